' Client proxy for the IService1 service contract. Each operation is offered in three calling
' styles, and all of them go through the WCF channel that the ClientBase base class owns. A
' synchronous method hands its arguments to MyBase.Channel and blocks until the reply arrives. A
' Begin/End pair forwards to the channel's asynchronous pattern. An ...Async method packs its
' arguments into an Object array and passes three private adapters to ClientBase.InvokeAsync.
' InvokeAsync calls the OnBegin adapter, which unpacks the array by position and calls the public
' Begin method; later it calls the OnEnd adapter, which calls End and wraps the single return
' value in a one-element array; finally it posts the On...Completed adapter, which raises the
' matching ...Completed event. Besides the channel, the only per-instance state is one trio of
' adapter delegates per operation, created by the first ...Async call and reused after that.
Namespace DORVEVIA.Maintenance.H2Cloud_ServiceReference
    
    ''' <summary>
    ''' Deriving from ClientBase(Of IService1) gives the class its Channel, its endpoint
    ''' configuration handling and InvokeAsync. Implementing IService1 lets callers hold the client
    ''' as the contract interface. DebuggerStepThrough makes the debugger step over these members
    ''' rather than into them, so stopping inside them needs an explicit breakpoint.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Service1Client
        Inherits System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1)
        Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1
        
        ''' <summary>
        ''' Begin adapter for GetDataAsync. This field and the next two stay Nothing until the first
        ''' full GetDataAsync call fills them; every later GetDataAsync call reuses the same three
        ''' delegates instead of allocating new ones.
        ''' </summary>
        Private onBeginGetDataDelegate As BeginOperationDelegate
        
        Private onEndGetDataDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Typed as SendOrPostCallback because InvokeAsync does not run the completion adapter
        ''' directly: it posts it through the synchronization context that was current when the
        ''' ...Async method was called.
        ''' </summary>
        Private onGetDataCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapter trio for GetDataUsingDataContractAsync, filled lazily like the GetData trio;
        ''' only that method's InvokeAsync call reads these fields.
        ''' </summary>
        Private onBeginGetDataUsingDataContractDelegate As BeginOperationDelegate
        
        Private onEndGetDataUsingDataContractDelegate As EndOperationDelegate
        
        Private onGetDataUsingDataContractCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapter trio for GetT_項目別ファイル構成情報Async. Each trio belongs to one operation, so passing a
        ''' delegate from another trio would unpack an argument array built for a different call.
        ''' </summary>
        Private onBeginGetT_項目別ファイル構成情報Delegate As BeginOperationDelegate
        
        Private onEndGetT_項目別ファイル構成情報Delegate As EndOperationDelegate
        
        Private onGetT_項目別ファイル構成情報CompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for GetT_FileListAsync; built on first use and kept for the lifetime of this
        ''' client instance.
        ''' </summary>
        Private onBeginGetT_FileListDelegate As BeginOperationDelegate
        
        Private onEndGetT_FileListDelegate As EndOperationDelegate
        
        Private onGetT_FileListCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for GetDownloadServerFileInfoAsync, whose argument array carries a single
        ''' String.
        ''' </summary>
        Private onBeginGetDownloadServerFileInfoDelegate As BeginOperationDelegate
        
        Private onEndGetDownloadServerFileInfoDelegate As EndOperationDelegate
        
        Private onGetDownloadServerFileInfoCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Update_T_FilePathAsync, the only operation here whose argument array pairs
        ''' a String with a List(Of String).
        ''' </summary>
        Private onBeginUpdate_T_FilePathDelegate As BeginOperationDelegate
        
        Private onEndUpdate_T_FilePathDelegate As EndOperationDelegate
        
        Private onUpdate_T_FilePathCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Get_DownLoadFileListAsync, which takes three Integer inputs.
        ''' </summary>
        Private onBeginGet_DownLoadFileListDelegate As BeginOperationDelegate
        
        Private onEndGet_DownLoadFileListDelegate As EndOperationDelegate
        
        Private onGet_DownLoadFileListCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Get_DownLoadFileList_forClientAsync, which takes one Integer input.
        ''' </summary>
        Private onBeginGet_DownLoadFileList_forClientDelegate As BeginOperationDelegate
        
        Private onEndGet_DownLoadFileList_forClientDelegate As EndOperationDelegate
        
        Private onGet_DownLoadFileList_forClientCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Get_DownLoadFileList_forCDAsync. Its array has the same three-Integer shape
        ''' as Get_DownLoadFileList, but the adapters are bound to different channel calls.
        ''' </summary>
        Private onBeginGet_DownLoadFileList_forCDDelegate As BeginOperationDelegate
        
        Private onEndGet_DownLoadFileList_forCDDelegate As EndOperationDelegate
        
        Private onGet_DownLoadFileList_forCDCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Get_DownLoadFileList_forCD_ShinkiCDModeAsync, whose array is an Integer
        ''' followed by a Boolean.
        ''' </summary>
        Private onBeginGet_DownLoadFileList_forCD_ShinkiCDModeDelegate As BeginOperationDelegate
        
        Private onEndGet_DownLoadFileList_forCD_ShinkiCDModeDelegate As EndOperationDelegate
        
        Private onGet_DownLoadFileList_forCD_ShinkiCDModeCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeAsync. The array has the
        ''' same Integer-then-Boolean shape as the previous trio, so accidentally swapping the two
        ''' trios would fail no cast and would simply call the wrong service operation.
        ''' </summary>
        Private onBeginGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeDelegate As BeginOperationDelegate
        
        Private onEndGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeDelegate As EndOperationDelegate
        
        Private onGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Get_DownLoadFileList_TypeAsync, the operation with four Integer inputs.
        ''' </summary>
        Private onBeginGet_DownLoadFileList_TypeDelegate As BeginOperationDelegate
        
        Private onEndGet_DownLoadFileList_TypeDelegate As EndOperationDelegate
        
        Private onGet_DownLoadFileList_TypeCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Get_ListTestAsync; its begin adapter never reads its argument array.
        ''' </summary>
        Private onBeginGet_ListTestDelegate As BeginOperationDelegate
        
        Private onEndGet_ListTestDelegate As EndOperationDelegate
        
        Private onGet_ListTestCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Get_CyumonID_ByHaspIDAsync, one of the operations with an Integer result;
        ''' that result is boxed when placed in the result array.
        ''' </summary>
        Private onBeginGet_CyumonID_ByHaspIDDelegate As BeginOperationDelegate
        
        Private onEndGet_CyumonID_ByHaspIDDelegate As EndOperationDelegate
        
        Private onGet_CyumonID_ByHaspIDCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Get_DownLoadProtectFile_forClientAsync, which yields a single
        ''' DownLoadProtectFile rather than a list.
        ''' </summary>
        Private onBeginGet_DownLoadProtectFile_forClientDelegate As BeginOperationDelegate
        
        Private onEndGet_DownLoadProtectFile_forClientDelegate As EndOperationDelegate
        
        Private onGet_DownLoadProtectFile_forClientCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Get_ProtectIDs_forCDAsync, an operation with no parameters.
        ''' </summary>
        Private onBeginGet_ProtectIDs_forCDDelegate As BeginOperationDelegate
        
        Private onEndGet_ProtectIDs_forCDDelegate As EndOperationDelegate
        
        Private onGet_ProtectIDs_forCDCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Update_T_DownloadServerFileInfoAsync; one String in, one Integer out.
        ''' </summary>
        Private onBeginUpdate_T_DownloadServerFileInfoDelegate As BeginOperationDelegate
        
        Private onEndUpdate_T_DownloadServerFileInfoDelegate As EndOperationDelegate
        
        Private onUpdate_T_DownloadServerFileInfoCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for VersionNotificationAsync; an Integer and a String in, a Boolean out.
        ''' </summary>
        Private onBeginVersionNotificationDelegate As BeginOperationDelegate
        
        Private onEndVersionNotificationDelegate As EndOperationDelegate
        
        Private onVersionNotificationCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Update_T_DownloadServerFileInfoWithVerCheckAsync; a String, an Integer and
        ''' a Boolean in, a list of KoshinFileResult out.
        ''' </summary>
        Private onBeginUpdate_T_DownloadServerFileInfoWithVerCheckDelegate As BeginOperationDelegate
        
        Private onEndUpdate_T_DownloadServerFileInfoWithVerCheckDelegate As EndOperationDelegate
        
        Private onUpdate_T_DownloadServerFileInfoWithVerCheckCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for Delete_T_DownloadServerFileInfoAsync, whose four-element array holds two
        ''' Strings and then two Booleans.
        ''' </summary>
        Private onBeginDelete_T_DownloadServerFileInfoDelegate As BeginOperationDelegate
        
        Private onEndDelete_T_DownloadServerFileInfoDelegate As EndOperationDelegate
        
        Private onDelete_T_DownloadServerFileInfoCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for GetProtectInfoByKoyukeyWithLicenseUsedAsync; a String and a Boolean in, a
        ''' ProtectInfo out.
        ''' </summary>
        Private onBeginGetProtectInfoByKoyukeyWithLicenseUsedDelegate As BeginOperationDelegate
        
        Private onEndGetProtectInfoByKoyukeyWithLicenseUsedDelegate As EndOperationDelegate
        
        Private onGetProtectInfoByKoyukeyWithLicenseUsedCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for GetProtectInfoByKoyukeyAsync; same ProtectInfo result as the previous trio,
        ''' but without the Boolean input.
        ''' </summary>
        Private onBeginGetProtectInfoByKoyukeyDelegate As BeginOperationDelegate
        
        Private onEndGetProtectInfoByKoyukeyDelegate As EndOperationDelegate
        
        Private onGetProtectInfoByKoyukeyCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for TourokuKoyukeyAsync, whose three String inputs are told apart only by
        ''' position.
        ''' </summary>
        Private onBeginTourokuKoyukeyDelegate As BeginOperationDelegate
        
        Private onEndTourokuKoyukeyDelegate As EndOperationDelegate
        
        Private onTourokuKoyukeyCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for ReleaseProtectByKoyukeyAsync, the only operation here with a Nullable(Of
        ''' Boolean) result.
        ''' </summary>
        Private onBeginReleaseProtectByKoyukeyDelegate As BeginOperationDelegate
        
        Private onEndReleaseProtectByKoyukeyDelegate As EndOperationDelegate
        
        Private onReleaseProtectByKoyukeyCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Adapters for CheckCloudLicenseOnlineAsync, an operation with no parameters and one
        ''' Integer result.
        ''' </summary>
        Private onBeginCheckCloudLicenseOnlineDelegate As BeginOperationDelegate
        
        Private onEndCheckCloudLicenseOnlineDelegate As EndOperationDelegate
        
        Private onCheckCloudLicenseOnlineCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Reads the client endpoint for this contract from the application configuration.
        ''' ClientBase throws InvalidOperationException if no such endpoint exists or if more than
        ''' one matches, so an application with several endpoints must use a named overload.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects the endpoint element whose name equals endpointConfigurationName; the binding,
        ''' address and behaviors all come from that element.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes the binding and behaviors from the named configuration element but replaces its
        ''' address with remoteAddress, which must parse as an absolute URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Works like the String overload, but an EndpointAddress can also carry identity and
        ''' address headers along with the URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Reads no configuration at all: the caller supplies both the binding and the address in
        ''' code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Raised by OnGetDataCompleted once for each GetDataAsync call, whether the call succeeded
        ''' or failed. Handlers should check e.Error first and use e.UserState to match the event to
        ''' the call that started it.
        ''' </summary>
        Public Event GetDataCompleted As System.EventHandler(Of GetDataCompletedEventArgs)
        
        ''' <summary>
        ''' Raised through the synchronization context captured when GetDataUsingDataContractAsync
        ''' was called, so under a UI context the handler runs on the UI thread.
        ''' </summary>
        Public Event GetDataUsingDataContractCompleted As System.EventHandler(Of GetDataUsingDataContractCompletedEventArgs)
        
        ''' <summary>
        ''' A handler added at any time before completion is still called, because the completion
        ''' adapter checks for subscribers only when the reply has been processed.
        ''' </summary>
        Public Event GetT_項目別ファイル構成情報Completed As System.EventHandler(Of GetT_項目別ファイル構成情報CompletedEventArgs)
        
        ''' <summary>
        ''' If no handler is attached when GetT_FileListAsync completes, its result and any error
        ''' are dropped without notice.
        ''' </summary>
        Public Event GetT_FileListCompleted As System.EventHandler(Of GetT_FileListCompletedEventArgs)
        
        Public Event GetDownloadServerFileInfoCompleted As System.EventHandler(Of GetDownloadServerFileInfoCompletedEventArgs)
        
        ''' <summary>
        ''' On success, its event arguments carry the Dictionary(Of String, String) from
        ''' Update_T_FilePath inside the result array.
        ''' </summary>
        Public Event Update_T_FilePathCompleted As System.EventHandler(Of Update_T_FilePathCompletedEventArgs)
        
        Public Event Get_DownLoadFileListCompleted As System.EventHandler(Of Get_DownLoadFileListCompletedEventArgs)
        
        Public Event Get_DownLoadFileList_forClientCompleted As System.EventHandler(Of Get_DownLoadFileList_forClientCompletedEventArgs)
        
        Public Event Get_DownLoadFileList_forCDCompleted As System.EventHandler(Of Get_DownLoadFileList_forCDCompletedEventArgs)
        
        Public Event Get_DownLoadFileList_forCD_ShinkiCDModeCompleted As System.EventHandler(Of Get_DownLoadFileList_forCD_ShinkiCDModeCompletedEventArgs)
        
        Public Event Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeCompleted As System.EventHandler(Of Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeCompletedEventArgs)
        
        Public Event Get_DownLoadFileList_TypeCompleted As System.EventHandler(Of Get_DownLoadFileList_TypeCompletedEventArgs)
        
        ''' <summary>
        ''' Raised for Get_ListTestAsync, which has no inputs, so e.UserState is the only way to
        ''' tell overlapping calls apart.
        ''' </summary>
        Public Event Get_ListTestCompleted As System.EventHandler(Of Get_ListTestCompletedEventArgs)
        
        Public Event Get_CyumonID_ByHaspIDCompleted As System.EventHandler(Of Get_CyumonID_ByHaspIDCompletedEventArgs)
        
        Public Event Get_DownLoadProtectFile_forClientCompleted As System.EventHandler(Of Get_DownLoadProtectFile_forClientCompletedEventArgs)
        
        Public Event Get_ProtectIDs_forCDCompleted As System.EventHandler(Of Get_ProtectIDs_forCDCompletedEventArgs)
        
        Public Event Update_T_DownloadServerFileInfoCompleted As System.EventHandler(Of Update_T_DownloadServerFileInfoCompletedEventArgs)
        
        ''' <summary>
        ''' Raised with the Boolean from VersionNotification boxed inside the result array given to
        ''' its event arguments.
        ''' </summary>
        Public Event VersionNotificationCompleted As System.EventHandler(Of VersionNotificationCompletedEventArgs)
        
        Public Event Update_T_DownloadServerFileInfoWithVerCheckCompleted As System.EventHandler(Of Update_T_DownloadServerFileInfoWithVerCheckCompletedEventArgs)
        
        Public Event Delete_T_DownloadServerFileInfoCompleted As System.EventHandler(Of Delete_T_DownloadServerFileInfoCompletedEventArgs)
        
        Public Event GetProtectInfoByKoyukeyWithLicenseUsedCompleted As System.EventHandler(Of GetProtectInfoByKoyukeyWithLicenseUsedCompletedEventArgs)
        
        Public Event GetProtectInfoByKoyukeyCompleted As System.EventHandler(Of GetProtectInfoByKoyukeyCompletedEventArgs)
        
        Public Event TourokuKoyukeyCompleted As System.EventHandler(Of TourokuKoyukeyCompletedEventArgs)
        
        ''' <summary>
        ''' The Nullable(Of Boolean) result reaches this event boxed: a result with no value becomes
        ''' Nothing in the array, and a result with a value becomes a boxed Boolean.
        ''' </summary>
        Public Event ReleaseProtectByKoyukeyCompleted As System.EventHandler(Of ReleaseProtectByKoyukeyCompletedEventArgs)
        
        ''' <summary>
        ''' Like every other completion event here, it is raised even after a fault, with e.Error
        ''' set.
        ''' </summary>
        Public Event CheckCloudLicenseOnlineCompleted As System.EventHandler(Of CheckCloudLicenseOnlineCompletedEventArgs)
        
        ''' <summary>
        ''' Blocking call that sends value over the channel and waits for the String reply. The
        ''' first use of MyBase.Channel creates and opens the channel, so the first call also pays
        ''' the connection cost; any fault is thrown from here.
        ''' </summary>
        Public Function GetData(ByVal value As Integer) As String Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.GetData
            Return MyBase.Channel.GetData(value)
        End Function
        
        ''' <summary>
        ''' Starts GetData without blocking. The callback runs when the reply arrives, and
        ''' asyncState comes back through the IAsyncResult. Each call must be paired with exactly
        ''' one EndGetData on the returned IAsyncResult.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetData(ByVal value As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGetData
            Return MyBase.Channel.BeginGetData(value, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the String for an IAsyncResult from BeginGetData. It blocks if the reply has not
        ''' arrived yet, and a failed call throws here rather than in BeginGetData.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetData(ByVal result As System.IAsyncResult) As String Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGetData
            Return MyBase.Channel.EndGetData(result)
        End Function
        
        ''' <summary>
        ''' Matches BeginOperationDelegate. InvokeAsync passes in the array built by GetDataAsync,
        ''' so inValues(0) must be the boxed Integer placed there; for GetDataAsync(7) the array is
        ''' {7} and value becomes 7.
        ''' </summary>
        Private Function OnBeginGetData(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim value As Integer = CType(inValues(0),Integer)
            Return Me.BeginGetData(value, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Matches EndOperationDelegate. The single return value is wrapped in a one-element array
        ''' because InvokeAsync carries results as Object(). An exception from EndGetData leaves
        ''' this method, and InvokeAsync records it as the completion error.
        ''' </summary>
        Private Function OnEndGetData(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As String = Me.EndGetData(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Runs through the captured synchronization context. It tests the backing field
        ''' GetDataCompletedEvent so that no event arguments are built when nobody listens; in that
        ''' case the result is discarded.
        ''' </summary>
        Private Sub OnGetDataCompleted(ByVal state As Object)
            If (Not (Me.GetDataCompletedEvent) Is Nothing) Then
                ' state is the InvokeAsyncCompletedEventArgs that InvokeAsync posts. Its Results
                ' is the array from OnEndGetData, or Nothing when the call failed.
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetDataCompleted(Me, New GetDataCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Convenience overload with no user state; handlers then see e.UserState as Nothing, so
        ''' concurrent calls made this way can be told apart only by their results.
        ''' </summary>
        Public Overloads Sub GetDataAsync(ByVal value As Integer)
            Me.GetDataAsync(value, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the three GetData adapters on first use and reuses them afterwards, then starts
        ''' the call. InvokeAsync returns at once, and the outcome arrives only through
        ''' GetDataCompleted.
        ''' </summary>
        Public Overloads Sub GetDataAsync(ByVal value As Integer, ByVal userState As Object)
            If (Me.onBeginGetDataDelegate Is Nothing) Then
                Me.onBeginGetDataDelegate = AddressOf Me.OnBeginGetData
            End If
            If (Me.onEndGetDataDelegate Is Nothing) Then
                Me.onEndGetDataDelegate = AddressOf Me.OnEndGetData
            End If
            If (Me.onGetDataCompletedDelegate Is Nothing) Then
                Me.onGetDataCompletedDelegate = AddressOf Me.OnGetDataCompleted
            End If
            ' The order of this argument array is the contract with OnBeginGetData, which reads
            ' inValues(0). Adding a parameter means extending both this array and that unpacking
            ' in step.
            MyBase.InvokeAsync(Me.onBeginGetDataDelegate, New Object() {value}, Me.onEndGetDataDelegate, Me.onGetDataCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends composite and blocks until the CompositeType reply arrives; a communication
        ''' failure or service fault is thrown from here to the caller.
        ''' </summary>
        Public Function GetDataUsingDataContract(ByVal composite As CompositeType) As CompositeType Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.GetDataUsingDataContract
            Return MyBase.Channel.GetDataUsingDataContract(composite)
        End Function
        
        ''' <summary>
        ''' Starts GetDataUsingDataContract on the channel; the caller gets no result until the
        ''' returned IAsyncResult is passed to EndGetDataUsingDataContract.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetDataUsingDataContract(ByVal composite As CompositeType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGetDataUsingDataContract
            Return MyBase.Channel.BeginGetDataUsingDataContract(composite, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Blocks until the reply for result is in, then returns the CompositeType or throws the
        ''' failure.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetDataUsingDataContract(ByVal result As System.IAsyncResult) As CompositeType Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGetDataUsingDataContract
            Return MyBase.Channel.EndGetDataUsingDataContract(result)
        End Function
        
        ''' <summary>
        ''' CType to CompositeType is a reference cast, so a Nothing composite given to
        ''' GetDataUsingDataContractAsync reaches BeginGetDataUsingDataContract as Nothing rather
        ''' than failing here.
        ''' </summary>
        Private Function OnBeginGetDataUsingDataContract(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim composite As CompositeType = CType(inValues(0),CompositeType)
            Return Me.BeginGetDataUsingDataContract(composite, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The CompositeType reply, possibly Nothing, becomes the only element of the result array.
        ''' </summary>
        Private Function OnEndGetDataUsingDataContract(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As CompositeType = Me.EndGetDataUsingDataContract(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Builds GetDataUsingDataContractCompletedEventArgs from the posted state. e.Results is
        ''' Nothing when OnEndGetDataUsingDataContract threw; the error then travels in e.Error
        ''' instead.
        ''' </summary>
        Private Sub OnGetDataUsingDataContractCompleted(ByVal state As Object)
            If (Not (Me.GetDataUsingDataContractCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetDataUsingDataContractCompleted(Me, New GetDataUsingDataContractCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the full overload with Nothing as the user state.
        ''' </summary>
        Public Overloads Sub GetDataUsingDataContractAsync(ByVal composite As CompositeType)
            Me.GetDataUsingDataContractAsync(composite, Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument array holds the very reference passed in as composite, not a snapshot of
        ''' its fields.
        ''' </summary>
        Public Overloads Sub GetDataUsingDataContractAsync(ByVal composite As CompositeType, ByVal userState As Object)
            If (Me.onBeginGetDataUsingDataContractDelegate Is Nothing) Then
                Me.onBeginGetDataUsingDataContractDelegate = AddressOf Me.OnBeginGetDataUsingDataContract
            End If
            If (Me.onEndGetDataUsingDataContractDelegate Is Nothing) Then
                Me.onEndGetDataUsingDataContractDelegate = AddressOf Me.OnEndGetDataUsingDataContract
            End If
            If (Me.onGetDataUsingDataContractCompletedDelegate Is Nothing) Then
                Me.onGetDataUsingDataContractCompletedDelegate = AddressOf Me.OnGetDataUsingDataContractCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGetDataUsingDataContractDelegate, New Object() {composite}, Me.onEndGetDataUsingDataContractDelegate, Me.onGetDataUsingDataContractCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Passes the three Integers straight to the channel, with no checks on this side, and
        ''' blocks for the list of T_項目別ファイル構成情報 records.
        ''' </summary>
        Public Function GetT_項目別ファイル構成情報(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer) As System.Collections.Generic.List(Of T_項目別ファイル構成情報) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.GetT_項目別ファイル構成情報
            Return MyBase.Channel.GetT_項目別ファイル構成情報(SeihinID, BukakariNen, BukakariTuki)
        End Function
        
        ''' <summary>
        ''' Non-blocking start of the same query. Unlike the event-based path, callback is invoked
        ''' on a channel thread, not through the caller's synchronization context.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetT_項目別ファイル構成情報(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGetT_項目別ファイル構成情報
            Return MyBase.Channel.BeginGetT_項目別ファイル構成情報(SeihinID, BukakariNen, BukakariTuki, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the list for an IAsyncResult from BeginGetT_項目別ファイル構成情報; a failed call throws
        ''' here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetT_項目別ファイル構成情報(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of T_項目別ファイル構成情報) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGetT_項目別ファイル構成情報
            Return MyBase.Channel.EndGetT_項目別ファイル構成情報(result)
        End Function
        
        ''' <summary>
        ''' Unpacks three positional Integers. For GetT_項目別ファイル構成情報Async(12, 2021, 4) the array is
        ''' {12, 2021, 4}, so SeihinID is 12, BukakariNen is 2021 and BukakariTuki is 4. Swapping
        ''' entries in the Async array would silently swap them here, because all three share one
        ''' type.
        ''' </summary>
        Private Function OnBeginGetT_項目別ファイル構成情報(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SeihinID As Integer = CType(inValues(0),Integer)
            Dim BukakariNen As Integer = CType(inValues(1),Integer)
            Dim BukakariTuki As Integer = CType(inValues(2),Integer)
            Return Me.BeginGetT_項目別ファイル構成情報(SeihinID, BukakariNen, BukakariTuki, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The List reference itself, not its items, is stored as element 0 of the result array.
        ''' </summary>
        Private Function OnEndGetT_項目別ファイル構成情報(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of T_項目別ファイル構成情報) = Me.EndGetT_項目別ファイル構成情報(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Completion adapter for this operation's event; it does nothing when no handler is
        ''' attached.
        ''' </summary>
        Private Sub OnGetT_項目別ファイル構成情報Completed(ByVal state As Object)
            If (Not (Me.GetT_項目別ファイル構成情報CompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetT_項目別ファイル構成情報Completed(Me, New GetT_項目別ファイル構成情報CompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards with Nothing as the user state, so completion handlers cannot correlate calls
        ''' made through this overload.
        ''' </summary>
        Public Overloads Sub GetT_項目別ファイル構成情報Async(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer)
            Me.GetT_項目別ファイル構成情報Async(SeihinID, BukakariNen, BukakariTuki, Nothing)
        End Sub
        
        Public Overloads Sub GetT_項目別ファイル構成情報Async(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer, ByVal userState As Object)
            If (Me.onBeginGetT_項目別ファイル構成情報Delegate Is Nothing) Then
                Me.onBeginGetT_項目別ファイル構成情報Delegate = AddressOf Me.OnBeginGetT_項目別ファイル構成情報
            End If
            If (Me.onEndGetT_項目別ファイル構成情報Delegate Is Nothing) Then
                Me.onEndGetT_項目別ファイル構成情報Delegate = AddressOf Me.OnEndGetT_項目別ファイル構成情報
            End If
            If (Me.onGetT_項目別ファイル構成情報CompletedDelegate Is Nothing) Then
                Me.onGetT_項目別ファイル構成情報CompletedDelegate = AddressOf Me.OnGetT_項目別ファイル構成情報Completed
            End If
            ' The array order {SeihinID, BukakariNen, BukakariTuki} must match the indexes 0, 1
            ' and 2 read in OnBeginGetT_項目別ファイル構成情報.
            MyBase.InvokeAsync(Me.onBeginGetT_項目別ファイル構成情報Delegate, New Object() {SeihinID, BukakariNen, BukakariTuki}, Me.onEndGetT_項目別ファイル構成情報Delegate, Me.onGetT_項目別ファイル構成情報CompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Takes the same three Integers as GetT_項目別ファイル構成情報, but calls a different service
        ''' operation and gets back only a List(Of String).
        ''' </summary>
        Public Function GetT_FileList(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer) As System.Collections.Generic.List(Of String) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.GetT_FileList
            Return MyBase.Channel.GetT_FileList(SeihinID, BukakariNen, BukakariTuki)
        End Function
        
        ''' <summary>
        ''' Starts GetT_FileList asynchronously; callback and asyncState are handed to the channel
        ''' unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetT_FileList(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGetT_FileList
            Return MyBase.Channel.BeginGetT_FileList(SeihinID, BukakariNen, BukakariTuki, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The IAsyncResult passed in must come from BeginGetT_FileList on this client; the call
        ''' blocks until that reply is available.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetT_FileList(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of String) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGetT_FileList
            Return MyBase.Channel.EndGetT_FileList(result)
        End Function
        
        ''' <summary>
        ''' Reads inValues by position. All three values are Integers, so reordering them in
        ''' GetT_FileListAsync would fail no cast and would silently send the values to the wrong
        ''' parameters.
        ''' </summary>
        Private Function OnBeginGetT_FileList(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SeihinID As Integer = CType(inValues(0),Integer)
            Dim BukakariNen As Integer = CType(inValues(1),Integer)
            Dim BukakariTuki As Integer = CType(inValues(2),Integer)
            Return Me.BeginGetT_FileList(SeihinID, BukakariNen, BukakariTuki, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Stores the List(Of String) reply, or Nothing, as the only result element.
        ''' </summary>
        Private Function OnEndGetT_FileList(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of String) = Me.EndGetT_FileList(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetT_FileListCompleted(ByVal state As Object)
            If (Not (Me.GetT_FileListCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetT_FileListCompleted(Me, New GetT_FileListCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub GetT_FileListAsync(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer)
            Me.GetT_FileListAsync(SeihinID, BukakariNen, BukakariTuki, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds this operation's three adapters when they are missing, then starts the call and
        ''' returns immediately; the list arrives only through GetT_FileListCompleted.
        ''' </summary>
        Public Overloads Sub GetT_FileListAsync(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer, ByVal userState As Object)
            If (Me.onBeginGetT_FileListDelegate Is Nothing) Then
                Me.onBeginGetT_FileListDelegate = AddressOf Me.OnBeginGetT_FileList
            End If
            If (Me.onEndGetT_FileListDelegate Is Nothing) Then
                Me.onEndGetT_FileListDelegate = AddressOf Me.OnEndGetT_FileList
            End If
            If (Me.onGetT_FileListCompletedDelegate Is Nothing) Then
                Me.onGetT_FileListCompletedDelegate = AddressOf Me.OnGetT_FileListCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGetT_FileListDelegate, New Object() {SeihinID, BukakariNen, BukakariTuki}, Me.onEndGetT_FileListDelegate, Me.onGetT_FileListCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends strUri and blocks for a List(Of T_ファイル情報); the string is forwarded without any
        ''' validation on this side.
        ''' </summary>
        Public Function GetDownloadServerFileInfo(ByVal strUri As String) As System.Collections.Generic.List(Of T_ファイル情報) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.GetDownloadServerFileInfo
            Return MyBase.Channel.GetDownloadServerFileInfo(strUri)
        End Function
        
        ''' <summary>
        ''' Starts the same lookup without blocking; pair it with EndGetDownloadServerFileInfo.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetDownloadServerFileInfo(ByVal strUri As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGetDownloadServerFileInfo
            Return MyBase.Channel.BeginGetDownloadServerFileInfo(strUri, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Blocks until the reply for the given IAsyncResult is in, then returns the list or throws
        ''' the failure.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetDownloadServerFileInfo(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of T_ファイル情報) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGetDownloadServerFileInfo
            Return MyBase.Channel.EndGetDownloadServerFileInfo(result)
        End Function
        
        Private Function OnBeginGetDownloadServerFileInfo(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' CType from Object to String returns Nothing for a Nothing element, so a Nothing
            ' strUri is forwarded as Nothing.
            Dim strUri As String = CType(inValues(0),String)
            Return Me.BeginGetDownloadServerFileInfo(strUri, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the returned list as element 0, where the event arguments receive it through
        ''' e.Results.
        ''' </summary>
        Private Function OnEndGetDownloadServerFileInfo(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of T_ファイル情報) = Me.EndGetDownloadServerFileInfo(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetDownloadServerFileInfoCompleted(ByVal state As Object)
            If (Not (Me.GetDownloadServerFileInfoCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetDownloadServerFileInfoCompleted(Me, New GetDownloadServerFileInfoCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub GetDownloadServerFileInfoAsync(ByVal strUri As String)
            Me.GetDownloadServerFileInfoAsync(strUri, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is never sent to the service. InvokeAsync keeps it locally and returns it in
        ''' GetDownloadServerFileInfoCompleted as e.UserState.
        ''' </summary>
        Public Overloads Sub GetDownloadServerFileInfoAsync(ByVal strUri As String, ByVal userState As Object)
            If (Me.onBeginGetDownloadServerFileInfoDelegate Is Nothing) Then
                Me.onBeginGetDownloadServerFileInfoDelegate = AddressOf Me.OnBeginGetDownloadServerFileInfo
            End If
            If (Me.onEndGetDownloadServerFileInfoDelegate Is Nothing) Then
                Me.onEndGetDownloadServerFileInfoDelegate = AddressOf Me.OnEndGetDownloadServerFileInfo
            End If
            If (Me.onGetDownloadServerFileInfoCompletedDelegate Is Nothing) Then
                Me.onGetDownloadServerFileInfoCompletedDelegate = AddressOf Me.OnGetDownloadServerFileInfoCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGetDownloadServerFileInfoDelegate, New Object() {strUri}, Me.onEndGetDownloadServerFileInfoDelegate, Me.onGetDownloadServerFileInfoCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends strUri together with a list of file names and blocks for a Dictionary(Of String,
        ''' String) reply. Nothing here checks that the list is non-empty or not Nothing.
        ''' </summary>
        Public Function Update_T_FilePath(ByVal strUri As String, ByVal strFilenameArray As System.Collections.Generic.List(Of String)) As System.Collections.Generic.Dictionary(Of String, String) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Update_T_FilePath
            Return MyBase.Channel.Update_T_FilePath(strUri, strFilenameArray)
        End Function
        
        ''' <summary>
        ''' Starts Update_T_FilePath without blocking; the dictionary can be obtained only from
        ''' EndUpdate_T_FilePath.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdate_T_FilePath(ByVal strUri As String, ByVal strFilenameArray As System.Collections.Generic.List(Of String), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginUpdate_T_FilePath
            Return MyBase.Channel.BeginUpdate_T_FilePath(strUri, strFilenameArray, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the dictionary for an IAsyncResult from BeginUpdate_T_FilePath, blocking until
        ''' it is available.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdate_T_FilePath(ByVal result As System.IAsyncResult) As System.Collections.Generic.Dictionary(Of String, String) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndUpdate_T_FilePath
            Return MyBase.Channel.EndUpdate_T_FilePath(result)
        End Function
        
        ''' <summary>
        ''' Element 0 is the String and element 1 the List(Of String); an array {strUri, names}
        ''' becomes the call BeginUpdate_T_FilePath(strUri, names, callback, asyncState).
        ''' </summary>
        Private Function OnBeginUpdate_T_FilePath(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim strUri As String = CType(inValues(0),String)
            ' Casts back to the same List reference the caller passed to Update_T_FilePathAsync;
            ' no copy of the list is made here.
            Dim strFilenameArray As System.Collections.Generic.List(Of String) = CType(inValues(1),System.Collections.Generic.List(Of String))
            Return Me.BeginUpdate_T_FilePath(strUri, strFilenameArray, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The Dictionary reply is stored whole as the single result element.
        ''' </summary>
        Private Function OnEndUpdate_T_FilePath(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.Dictionary(Of String, String) = Me.EndUpdate_T_FilePath(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises Update_T_FilePathCompleted only when a handler is attached; otherwise the
        ''' dictionary is dropped.
        ''' </summary>
        Private Sub OnUpdate_T_FilePathCompleted(ByVal state As Object)
            If (Not (Me.Update_T_FilePathCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Update_T_FilePathCompleted(Me, New Update_T_FilePathCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Update_T_FilePathAsync(ByVal strUri As String, ByVal strFilenameArray As System.Collections.Generic.List(Of String))
            Me.Update_T_FilePathAsync(strUri, strFilenameArray, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the adapters if needed and queues the call, placing the two inputs in the order
        ''' OnBeginUpdate_T_FilePath expects.
        ''' </summary>
        Public Overloads Sub Update_T_FilePathAsync(ByVal strUri As String, ByVal strFilenameArray As System.Collections.Generic.List(Of String), ByVal userState As Object)
            If (Me.onBeginUpdate_T_FilePathDelegate Is Nothing) Then
                Me.onBeginUpdate_T_FilePathDelegate = AddressOf Me.OnBeginUpdate_T_FilePath
            End If
            If (Me.onEndUpdate_T_FilePathDelegate Is Nothing) Then
                Me.onEndUpdate_T_FilePathDelegate = AddressOf Me.OnEndUpdate_T_FilePath
            End If
            If (Me.onUpdate_T_FilePathCompletedDelegate Is Nothing) Then
                Me.onUpdate_T_FilePathCompletedDelegate = AddressOf Me.OnUpdate_T_FilePathCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginUpdate_T_FilePathDelegate, New Object() {strUri, strFilenameArray}, Me.onEndUpdate_T_FilePathDelegate, Me.onUpdate_T_FilePathCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocks for the List(Of DownLoadFile) that matches the three Integer inputs.
        ''' </summary>
        Public Function Get_DownLoadFileList(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer) As System.Collections.Generic.List(Of DownLoadFile) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Get_DownLoadFileList
            Return MyBase.Channel.Get_DownLoadFileList(SeihinID, BukakariNen, BukakariTuki)
        End Function
        
        ''' <summary>
        ''' Asynchronous start; callback and asyncState go to the channel unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGet_DownLoadFileList(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGet_DownLoadFileList
            Return MyBase.Channel.BeginGet_DownLoadFileList(SeihinID, BukakariNen, BukakariTuki, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the list once the reply for result is in, and throws if the call failed.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGet_DownLoadFileList(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of DownLoadFile) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGet_DownLoadFileList
            Return MyBase.Channel.EndGet_DownLoadFileList(result)
        End Function
        
        ''' <summary>
        ''' Unpacks {SeihinID, BukakariNen, BukakariTuki}; with Get_DownLoadFileListAsync(4, 2023,
        ''' 11) the values 4, 2023 and 11 land in that order.
        ''' </summary>
        Private Function OnBeginGet_DownLoadFileList(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SeihinID As Integer = CType(inValues(0),Integer)
            Dim BukakariNen As Integer = CType(inValues(1),Integer)
            Dim BukakariTuki As Integer = CType(inValues(2),Integer)
            Return Me.BeginGet_DownLoadFileList(SeihinID, BukakariNen, BukakariTuki, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The DownLoadFile list becomes element 0 of the result array.
        ''' </summary>
        Private Function OnEndGet_DownLoadFileList(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of DownLoadFile) = Me.EndGet_DownLoadFileList(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises Get_DownLoadFileListCompleted only when at least one handler is attached.
        ''' </summary>
        Private Sub OnGet_DownLoadFileListCompleted(ByVal state As Object)
            If (Not (Me.Get_DownLoadFileListCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Get_DownLoadFileListCompleted(Me, New Get_DownLoadFileListCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Get_DownLoadFileListAsync(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer)
            Me.Get_DownLoadFileListAsync(SeihinID, BukakariNen, BukakariTuki, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full overload: makes sure the three adapters exist, then starts InvokeAsync with the
        ''' three Integers boxed into the argument array.
        ''' </summary>
        Public Overloads Sub Get_DownLoadFileListAsync(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer, ByVal userState As Object)
            If (Me.onBeginGet_DownLoadFileListDelegate Is Nothing) Then
                Me.onBeginGet_DownLoadFileListDelegate = AddressOf Me.OnBeginGet_DownLoadFileList
            End If
            If (Me.onEndGet_DownLoadFileListDelegate Is Nothing) Then
                Me.onEndGet_DownLoadFileListDelegate = AddressOf Me.OnEndGet_DownLoadFileList
            End If
            If (Me.onGet_DownLoadFileListCompletedDelegate Is Nothing) Then
                Me.onGet_DownLoadFileListCompletedDelegate = AddressOf Me.OnGet_DownLoadFileListCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGet_DownLoadFileListDelegate, New Object() {SeihinID, BukakariNen, BukakariTuki}, Me.onEndGet_DownLoadFileListDelegate, Me.onGet_DownLoadFileListCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Single-Integer variant that blocks for a List(Of DownLoadFile); unlike
        ''' Get_DownLoadFileList it sends no BukakariNen or BukakariTuki.
        ''' </summary>
        Public Function Get_DownLoadFileList_forClient(ByVal SeihinID As Integer) As System.Collections.Generic.List(Of DownLoadFile) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Get_DownLoadFileList_forClient
            Return MyBase.Channel.Get_DownLoadFileList_forClient(SeihinID)
        End Function
        
        ''' <summary>
        ''' Starts the single-Integer download-list query without blocking.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGet_DownLoadFileList_forClient(ByVal SeihinID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGet_DownLoadFileList_forClient
            Return MyBase.Channel.BeginGet_DownLoadFileList_forClient(SeihinID, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGet_DownLoadFileList_forClient(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of DownLoadFile) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGet_DownLoadFileList_forClient
            Return MyBase.Channel.EndGet_DownLoadFileList_forClient(result)
        End Function
        
        ''' <summary>
        ''' Reads only inValues(0); the array from Get_DownLoadFileList_forClientAsync has exactly
        ''' one element.
        ''' </summary>
        Private Function OnBeginGet_DownLoadFileList_forClient(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SeihinID As Integer = CType(inValues(0),Integer)
            Return Me.BeginGet_DownLoadFileList_forClient(SeihinID, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The list reply becomes the single result element.
        ''' </summary>
        Private Function OnEndGet_DownLoadFileList_forClient(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of DownLoadFile) = Me.EndGet_DownLoadFileList_forClient(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGet_DownLoadFileList_forClientCompleted(ByVal state As Object)
            If (Not (Me.Get_DownLoadFileList_forClientCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Get_DownLoadFileList_forClientCompleted(Me, New Get_DownLoadFileList_forClientCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Get_DownLoadFileList_forClientAsync(ByVal SeihinID As Integer)
            Me.Get_DownLoadFileList_forClientAsync(SeihinID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Queues the call with the one-element array {SeihinID}; the method returns before any
        ''' network work is done.
        ''' </summary>
        Public Overloads Sub Get_DownLoadFileList_forClientAsync(ByVal SeihinID As Integer, ByVal userState As Object)
            If (Me.onBeginGet_DownLoadFileList_forClientDelegate Is Nothing) Then
                Me.onBeginGet_DownLoadFileList_forClientDelegate = AddressOf Me.OnBeginGet_DownLoadFileList_forClient
            End If
            If (Me.onEndGet_DownLoadFileList_forClientDelegate Is Nothing) Then
                Me.onEndGet_DownLoadFileList_forClientDelegate = AddressOf Me.OnEndGet_DownLoadFileList_forClient
            End If
            If (Me.onGet_DownLoadFileList_forClientCompletedDelegate Is Nothing) Then
                Me.onGet_DownLoadFileList_forClientCompletedDelegate = AddressOf Me.OnGet_DownLoadFileList_forClientCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGet_DownLoadFileList_forClientDelegate, New Object() {SeihinID}, Me.onEndGet_DownLoadFileList_forClientDelegate, Me.onGet_DownLoadFileList_forClientCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Three-Integer query with the same shape as Get_DownLoadFileList, but it goes to a
        ''' separate contract operation, so the two are not interchangeable.
        ''' </summary>
        Public Function Get_DownLoadFileList_forCD(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer) As System.Collections.Generic.List(Of DownLoadFile) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Get_DownLoadFileList_forCD
            Return MyBase.Channel.Get_DownLoadFileList_forCD(SeihinID, BukakariNen, BukakariTuki)
        End Function
        
        ''' <summary>
        ''' Starts Get_DownLoadFileList_forCD without blocking; the list comes from the matching End
        ''' call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGet_DownLoadFileList_forCD(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGet_DownLoadFileList_forCD
            Return MyBase.Channel.BeginGet_DownLoadFileList_forCD(SeihinID, BukakariNen, BukakariTuki, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the list for an IAsyncResult from BeginGet_DownLoadFileList_forCD, blocking if
        ''' the reply is still pending.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGet_DownLoadFileList_forCD(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of DownLoadFile) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGet_DownLoadFileList_forCD
            Return MyBase.Channel.EndGet_DownLoadFileList_forCD(result)
        End Function
        
        ''' <summary>
        ''' Unpacks by position, mirroring the array built in Get_DownLoadFileList_forCDAsync.
        ''' </summary>
        Private Function OnBeginGet_DownLoadFileList_forCD(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SeihinID As Integer = CType(inValues(0),Integer)
            Dim BukakariNen As Integer = CType(inValues(1),Integer)
            Dim BukakariTuki As Integer = CType(inValues(2),Integer)
            Return Me.BeginGet_DownLoadFileList_forCD(SeihinID, BukakariNen, BukakariTuki, callback, asyncState)
        End Function
        
        Private Function OnEndGet_DownLoadFileList_forCD(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of DownLoadFile) = Me.EndGet_DownLoadFileList_forCD(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' The cast of state to InvokeAsyncCompletedEventArgs matches what InvokeAsync posts for
        ''' every operation.
        ''' </summary>
        Private Sub OnGet_DownLoadFileList_forCDCompleted(ByVal state As Object)
            If (Not (Me.Get_DownLoadFileList_forCDCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Get_DownLoadFileList_forCDCompleted(Me, New Get_DownLoadFileList_forCDCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Get_DownLoadFileList_forCDAsync(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer)
            Me.Get_DownLoadFileList_forCDAsync(SeihinID, BukakariNen, BukakariTuki, Nothing)
        End Sub
        
        ''' <summary>
        ''' Fills any missing adapters, then queues {SeihinID, BukakariNen, BukakariTuki}.
        ''' </summary>
        Public Overloads Sub Get_DownLoadFileList_forCDAsync(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer, ByVal userState As Object)
            If (Me.onBeginGet_DownLoadFileList_forCDDelegate Is Nothing) Then
                Me.onBeginGet_DownLoadFileList_forCDDelegate = AddressOf Me.OnBeginGet_DownLoadFileList_forCD
            End If
            If (Me.onEndGet_DownLoadFileList_forCDDelegate Is Nothing) Then
                Me.onEndGet_DownLoadFileList_forCDDelegate = AddressOf Me.OnEndGet_DownLoadFileList_forCD
            End If
            If (Me.onGet_DownLoadFileList_forCDCompletedDelegate Is Nothing) Then
                Me.onGet_DownLoadFileList_forCDCompletedDelegate = AddressOf Me.OnGet_DownLoadFileList_forCDCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGet_DownLoadFileList_forCDDelegate, New Object() {SeihinID, BukakariNen, BukakariTuki}, Me.onEndGet_DownLoadFileList_forCDDelegate, Me.onGet_DownLoadFileList_forCDCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends an Integer and a Boolean and blocks for a List(Of DownLoadFile).
        ''' </summary>
        Public Function Get_DownLoadFileList_forCD_ShinkiCDMode(ByVal SeihinID As Integer, ByVal ShinkiCDMode As Boolean) As System.Collections.Generic.List(Of DownLoadFile) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Get_DownLoadFileList_forCD_ShinkiCDMode
            Return MyBase.Channel.Get_DownLoadFileList_forCD_ShinkiCDMode(SeihinID, ShinkiCDMode)
        End Function
        
        ''' <summary>
        ''' Non-blocking form; the Boolean is sent exactly as given.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGet_DownLoadFileList_forCD_ShinkiCDMode(ByVal SeihinID As Integer, ByVal ShinkiCDMode As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGet_DownLoadFileList_forCD_ShinkiCDMode
            Return MyBase.Channel.BeginGet_DownLoadFileList_forCD_ShinkiCDMode(SeihinID, ShinkiCDMode, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGet_DownLoadFileList_forCD_ShinkiCDMode(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of DownLoadFile) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGet_DownLoadFileList_forCD_ShinkiCDMode
            Return MyBase.Channel.EndGet_DownLoadFileList_forCD_ShinkiCDMode(result)
        End Function
        
        ''' <summary>
        ''' inValues(0) is the Integer and inValues(1) the Boolean;
        ''' Get_DownLoadFileList_forCD_ShinkiCDModeAsync(3, True) becomes
        ''' BeginGet_DownLoadFileList_forCD_ShinkiCDMode(3, True, callback, asyncState).
        ''' </summary>
        Private Function OnBeginGet_DownLoadFileList_forCD_ShinkiCDMode(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SeihinID As Integer = CType(inValues(0),Integer)
            Dim ShinkiCDMode As Boolean = CType(inValues(1),Boolean)
            Return Me.BeginGet_DownLoadFileList_forCD_ShinkiCDMode(SeihinID, ShinkiCDMode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the list as the single result element.
        ''' </summary>
        Private Function OnEndGet_DownLoadFileList_forCD_ShinkiCDMode(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of DownLoadFile) = Me.EndGet_DownLoadFileList_forCD_ShinkiCDMode(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGet_DownLoadFileList_forCD_ShinkiCDModeCompleted(ByVal state As Object)
            If (Not (Me.Get_DownLoadFileList_forCD_ShinkiCDModeCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Get_DownLoadFileList_forCD_ShinkiCDModeCompleted(Me, New Get_DownLoadFileList_forCD_ShinkiCDModeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Get_DownLoadFileList_forCD_ShinkiCDModeAsync(ByVal SeihinID As Integer, ByVal ShinkiCDMode As Boolean)
            Me.Get_DownLoadFileList_forCD_ShinkiCDModeAsync(SeihinID, ShinkiCDMode, Nothing)
        End Sub
        
        ''' <summary>
        ''' ShinkiCDMode is boxed into the array as a Boolean and unboxed again in
        ''' OnBeginGet_DownLoadFileList_forCD_ShinkiCDMode.
        ''' </summary>
        Public Overloads Sub Get_DownLoadFileList_forCD_ShinkiCDModeAsync(ByVal SeihinID As Integer, ByVal ShinkiCDMode As Boolean, ByVal userState As Object)
            If (Me.onBeginGet_DownLoadFileList_forCD_ShinkiCDModeDelegate Is Nothing) Then
                Me.onBeginGet_DownLoadFileList_forCD_ShinkiCDModeDelegate = AddressOf Me.OnBeginGet_DownLoadFileList_forCD_ShinkiCDMode
            End If
            If (Me.onEndGet_DownLoadFileList_forCD_ShinkiCDModeDelegate Is Nothing) Then
                Me.onEndGet_DownLoadFileList_forCD_ShinkiCDModeDelegate = AddressOf Me.OnEndGet_DownLoadFileList_forCD_ShinkiCDMode
            End If
            If (Me.onGet_DownLoadFileList_forCD_ShinkiCDModeCompletedDelegate Is Nothing) Then
                Me.onGet_DownLoadFileList_forCD_ShinkiCDModeCompletedDelegate = AddressOf Me.OnGet_DownLoadFileList_forCD_ShinkiCDModeCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGet_DownLoadFileList_forCD_ShinkiCDModeDelegate, New Object() {SeihinID, ShinkiCDMode}, Me.onEndGet_DownLoadFileList_forCD_ShinkiCDModeDelegate, Me.onGet_DownLoadFileList_forCD_ShinkiCDModeCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Takes the same Integer-and-Boolean inputs as Get_DownLoadFileList_forCD_ShinkiCDMode,
        ''' but the Integer is CyumonID rather than SeihinID, so passing one identifier where the
        ''' other is expected compiles without complaint.
        ''' </summary>
        Public Function Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode(ByVal CyumonID As Integer, ByVal ShinkiCDMode As Boolean) As System.Collections.Generic.List(Of DownLoadFile) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode
            Return MyBase.Channel.Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode(CyumonID, ShinkiCDMode)
        End Function
        
        ''' <summary>
        ''' Starts the CyumonID-based query without blocking.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode(ByVal CyumonID As Integer, ByVal ShinkiCDMode As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode
            Return MyBase.Channel.BeginGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode(CyumonID, ShinkiCDMode, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of DownLoadFile) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode
            Return MyBase.Channel.EndGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode(result)
        End Function
        
        ''' <summary>
        ''' Reads CyumonID from index 0 and ShinkiCDMode from index 1.
        ''' </summary>
        Private Function OnBeginGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim CyumonID As Integer = CType(inValues(0),Integer)
            Dim ShinkiCDMode As Boolean = CType(inValues(1),Boolean)
            Return Me.BeginGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode(CyumonID, ShinkiCDMode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The DownLoadFile list is boxed as the only element of the result array.
        ''' </summary>
        Private Function OnEndGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of DownLoadFile) = Me.EndGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeCompleted(ByVal state As Object)
            If (Not (Me.Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeCompleted(Me, New Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeAsync(ByVal CyumonID As Integer, ByVal ShinkiCDMode As Boolean)
            Me.Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeAsync(CyumonID, ShinkiCDMode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Queues the call with {CyumonID, ShinkiCDMode}; the list comes back only through the
        ''' completion event.
        ''' </summary>
        Public Overloads Sub Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeAsync(ByVal CyumonID As Integer, ByVal ShinkiCDMode As Boolean, ByVal userState As Object)
            If (Me.onBeginGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeDelegate Is Nothing) Then
                Me.onBeginGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeDelegate = AddressOf Me.OnBeginGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode
            End If
            If (Me.onEndGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeDelegate Is Nothing) Then
                Me.onEndGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeDelegate = AddressOf Me.OnEndGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDMode
            End If
            If (Me.onGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeCompletedDelegate Is Nothing) Then
                Me.onGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeCompletedDelegate = AddressOf Me.OnGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeDelegate, New Object() {CyumonID, ShinkiCDMode}, Me.onEndGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeDelegate, Me.onGet_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Takes four Integer inputs; the fourth, DownLoadType, is forwarded as is, with no range
        ''' check on the client.
        ''' </summary>
        Public Function Get_DownLoadFileList_Type(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer, ByVal DownLoadType As Integer) As System.Collections.Generic.List(Of DownLoadFile) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Get_DownLoadFileList_Type
            Return MyBase.Channel.Get_DownLoadFileList_Type(SeihinID, BukakariNen, BukakariTuki, DownLoadType)
        End Function
        
        ''' <summary>
        ''' Non-blocking start of the four-Integer query.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGet_DownLoadFileList_Type(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer, ByVal DownLoadType As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGet_DownLoadFileList_Type
            Return MyBase.Channel.BeginGet_DownLoadFileList_Type(SeihinID, BukakariNen, BukakariTuki, DownLoadType, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGet_DownLoadFileList_Type(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of DownLoadFile) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGet_DownLoadFileList_Type
            Return MyBase.Channel.EndGet_DownLoadFileList_Type(result)
        End Function
        
        ''' <summary>
        ''' Unpacks four Integers by position; Get_DownLoadFileList_TypeAsync(5, 2022, 10, 2) yields
        ''' SeihinID 5, BukakariNen 2022, BukakariTuki 10 and DownLoadType 2. Any reordering would
        ''' go unnoticed because every element is an Integer.
        ''' </summary>
        Private Function OnBeginGet_DownLoadFileList_Type(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SeihinID As Integer = CType(inValues(0),Integer)
            Dim BukakariNen As Integer = CType(inValues(1),Integer)
            Dim BukakariTuki As Integer = CType(inValues(2),Integer)
            Dim DownLoadType As Integer = CType(inValues(3),Integer)
            Return Me.BeginGet_DownLoadFileList_Type(SeihinID, BukakariNen, BukakariTuki, DownLoadType, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the list as a one-element array for InvokeAsync.
        ''' </summary>
        Private Function OnEndGet_DownLoadFileList_Type(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of DownLoadFile) = Me.EndGet_DownLoadFileList_Type(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGet_DownLoadFileList_TypeCompleted(ByVal state As Object)
            If (Not (Me.Get_DownLoadFileList_TypeCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Get_DownLoadFileList_TypeCompleted(Me, New Get_DownLoadFileList_TypeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Get_DownLoadFileList_TypeAsync(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer, ByVal DownLoadType As Integer)
            Me.Get_DownLoadFileList_TypeAsync(SeihinID, BukakariNen, BukakariTuki, DownLoadType, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds adapters on demand, then starts the call with the four inputs in the order
        ''' OnBeginGet_DownLoadFileList_Type reads them.
        ''' </summary>
        Public Overloads Sub Get_DownLoadFileList_TypeAsync(ByVal SeihinID As Integer, ByVal BukakariNen As Integer, ByVal BukakariTuki As Integer, ByVal DownLoadType As Integer, ByVal userState As Object)
            If (Me.onBeginGet_DownLoadFileList_TypeDelegate Is Nothing) Then
                Me.onBeginGet_DownLoadFileList_TypeDelegate = AddressOf Me.OnBeginGet_DownLoadFileList_Type
            End If
            If (Me.onEndGet_DownLoadFileList_TypeDelegate Is Nothing) Then
                Me.onEndGet_DownLoadFileList_TypeDelegate = AddressOf Me.OnEndGet_DownLoadFileList_Type
            End If
            If (Me.onGet_DownLoadFileList_TypeCompletedDelegate Is Nothing) Then
                Me.onGet_DownLoadFileList_TypeCompletedDelegate = AddressOf Me.OnGet_DownLoadFileList_TypeCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGet_DownLoadFileList_TypeDelegate, New Object() {SeihinID, BukakariNen, BukakariTuki, DownLoadType}, Me.onEndGet_DownLoadFileList_TypeDelegate, Me.onGet_DownLoadFileList_TypeCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Call with no parameters that blocks for a List(Of String).
        ''' </summary>
        Public Function Get_ListTest() As System.Collections.Generic.List(Of String) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Get_ListTest
            Return MyBase.Channel.Get_ListTest
        End Function
        
        ''' <summary>
        ''' Begin form of the call with no parameters; only callback and asyncState are passed.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGet_ListTest(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGet_ListTest
            Return MyBase.Channel.BeginGet_ListTest(callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGet_ListTest(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of String) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGet_ListTest
            Return MyBase.Channel.EndGet_ListTest(result)
        End Function
        
        ''' <summary>
        ''' Ignores inValues because Get_ListTestAsync passes Nothing for the argument array;
        ''' indexing inValues here would fail with a null reference.
        ''' </summary>
        Private Function OnBeginGet_ListTest(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginGet_ListTest(callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the List(Of String) reply as the single result element.
        ''' </summary>
        Private Function OnEndGet_ListTest(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of String) = Me.EndGet_ListTest(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGet_ListTestCompleted(ByVal state As Object)
            If (Not (Me.Get_ListTestCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Get_ListTestCompleted(Me, New Get_ListTestCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Get_ListTestAsync()
            Me.Get_ListTestAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Nothing is passed as inValues because there are no inputs. If a parameter is added, this
        ''' array and OnBeginGet_ListTest must change together.
        ''' </summary>
        Public Overloads Sub Get_ListTestAsync(ByVal userState As Object)
            If (Me.onBeginGet_ListTestDelegate Is Nothing) Then
                Me.onBeginGet_ListTestDelegate = AddressOf Me.OnBeginGet_ListTest
            End If
            If (Me.onEndGet_ListTestDelegate Is Nothing) Then
                Me.onEndGet_ListTestDelegate = AddressOf Me.OnEndGet_ListTest
            End If
            If (Me.onGet_ListTestCompletedDelegate Is Nothing) Then
                Me.onGet_ListTestCompletedDelegate = AddressOf Me.OnGet_ListTestCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGet_ListTestDelegate, Nothing, Me.onEndGet_ListTestDelegate, Me.onGet_ListTestCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends one Integer and blocks for an Integer reply.
        ''' </summary>
        Public Function Get_CyumonID_ByHaspID(ByVal HaspID As Integer) As Integer Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Get_CyumonID_ByHaspID
            Return MyBase.Channel.Get_CyumonID_ByHaspID(HaspID)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGet_CyumonID_ByHaspID(ByVal HaspID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGet_CyumonID_ByHaspID
            Return MyBase.Channel.BeginGet_CyumonID_ByHaspID(HaspID, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Integer for the given IAsyncResult; a failed call throws here instead of
        ''' returning a value.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGet_CyumonID_ByHaspID(ByVal result As System.IAsyncResult) As Integer Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGet_CyumonID_ByHaspID
            Return MyBase.Channel.EndGet_CyumonID_ByHaspID(result)
        End Function
        
        ''' <summary>
        ''' Unboxes the single Integer that Get_CyumonID_ByHaspIDAsync placed in the array.
        ''' </summary>
        Private Function OnBeginGet_CyumonID_ByHaspID(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim HaspID As Integer = CType(inValues(0),Integer)
            Return Me.BeginGet_CyumonID_ByHaspID(HaspID, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The Integer result is boxed when stored in the Object array. On success, element 0
        ''' always holds a boxed Integer, even when the value is 0.
        ''' </summary>
        Private Function OnEndGet_CyumonID_ByHaspID(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Integer = Me.EndGet_CyumonID_ByHaspID(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGet_CyumonID_ByHaspIDCompleted(ByVal state As Object)
            If (Not (Me.Get_CyumonID_ByHaspIDCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Get_CyumonID_ByHaspIDCompleted(Me, New Get_CyumonID_ByHaspIDCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Get_CyumonID_ByHaspIDAsync(ByVal HaspID As Integer)
            Me.Get_CyumonID_ByHaspIDAsync(HaspID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the adapters if missing and queues {HaspID}.
        ''' </summary>
        Public Overloads Sub Get_CyumonID_ByHaspIDAsync(ByVal HaspID As Integer, ByVal userState As Object)
            If (Me.onBeginGet_CyumonID_ByHaspIDDelegate Is Nothing) Then
                Me.onBeginGet_CyumonID_ByHaspIDDelegate = AddressOf Me.OnBeginGet_CyumonID_ByHaspID
            End If
            If (Me.onEndGet_CyumonID_ByHaspIDDelegate Is Nothing) Then
                Me.onEndGet_CyumonID_ByHaspIDDelegate = AddressOf Me.OnEndGet_CyumonID_ByHaspID
            End If
            If (Me.onGet_CyumonID_ByHaspIDCompletedDelegate Is Nothing) Then
                Me.onGet_CyumonID_ByHaspIDCompletedDelegate = AddressOf Me.OnGet_CyumonID_ByHaspIDCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGet_CyumonID_ByHaspIDDelegate, New Object() {HaspID}, Me.onEndGet_CyumonID_ByHaspIDDelegate, Me.onGet_CyumonID_ByHaspIDCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocks for a single DownLoadProtectFile for the given SeihinID; the returned value is
        ''' whatever the channel deserializes, possibly Nothing.
        ''' </summary>
        Public Function Get_DownLoadProtectFile_forClient(ByVal SeihinID As Integer) As DownLoadProtectFile Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Get_DownLoadProtectFile_forClient
            Return MyBase.Channel.Get_DownLoadProtectFile_forClient(SeihinID)
        End Function
        
        ''' <summary>
        ''' Starts the protect-file request without blocking.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGet_DownLoadProtectFile_forClient(ByVal SeihinID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGet_DownLoadProtectFile_forClient
            Return MyBase.Channel.BeginGet_DownLoadProtectFile_forClient(SeihinID, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGet_DownLoadProtectFile_forClient(ByVal result As System.IAsyncResult) As DownLoadProtectFile Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGet_DownLoadProtectFile_forClient
            Return MyBase.Channel.EndGet_DownLoadProtectFile_forClient(result)
        End Function
        
        ''' <summary>
        ''' Single-element unpacking; index 0 is SeihinID.
        ''' </summary>
        Private Function OnBeginGet_DownLoadProtectFile_forClient(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SeihinID As Integer = CType(inValues(0),Integer)
            Return Me.BeginGet_DownLoadProtectFile_forClient(SeihinID, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' A Nothing reply is stored as a Nothing element, which differs from the whole results
        ''' array being Nothing after a failure.
        ''' </summary>
        Private Function OnEndGet_DownLoadProtectFile_forClient(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As DownLoadProtectFile = Me.EndGet_DownLoadProtectFile_forClient(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGet_DownLoadProtectFile_forClientCompleted(ByVal state As Object)
            If (Not (Me.Get_DownLoadProtectFile_forClientCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Get_DownLoadProtectFile_forClientCompleted(Me, New Get_DownLoadProtectFile_forClientCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Get_DownLoadProtectFile_forClientAsync(ByVal SeihinID As Integer)
            Me.Get_DownLoadProtectFile_forClientAsync(SeihinID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Queues the call with {SeihinID} after building any missing adapters.
        ''' </summary>
        Public Overloads Sub Get_DownLoadProtectFile_forClientAsync(ByVal SeihinID As Integer, ByVal userState As Object)
            If (Me.onBeginGet_DownLoadProtectFile_forClientDelegate Is Nothing) Then
                Me.onBeginGet_DownLoadProtectFile_forClientDelegate = AddressOf Me.OnBeginGet_DownLoadProtectFile_forClient
            End If
            If (Me.onEndGet_DownLoadProtectFile_forClientDelegate Is Nothing) Then
                Me.onEndGet_DownLoadProtectFile_forClientDelegate = AddressOf Me.OnEndGet_DownLoadProtectFile_forClient
            End If
            If (Me.onGet_DownLoadProtectFile_forClientCompletedDelegate Is Nothing) Then
                Me.onGet_DownLoadProtectFile_forClientCompletedDelegate = AddressOf Me.OnGet_DownLoadProtectFile_forClientCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGet_DownLoadProtectFile_forClientDelegate, New Object() {SeihinID}, Me.onEndGet_DownLoadProtectFile_forClientDelegate, Me.onGet_DownLoadProtectFile_forClientCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Call with no parameters that returns a List(Of ProtectIDList).
        ''' </summary>
        Public Function Get_ProtectIDs_forCD() As System.Collections.Generic.List(Of ProtectIDList) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Get_ProtectIDs_forCD
            Return MyBase.Channel.Get_ProtectIDs_forCD
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGet_ProtectIDs_forCD(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGet_ProtectIDs_forCD
            Return MyBase.Channel.BeginGet_ProtectIDs_forCD(callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the ProtectIDList list for the IAsyncResult from BeginGet_ProtectIDs_forCD.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGet_ProtectIDs_forCD(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of ProtectIDList) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGet_ProtectIDs_forCD
            Return MyBase.Channel.EndGet_ProtectIDs_forCD(result)
        End Function
        
        ''' <summary>
        ''' inValues is Nothing here, because Get_ProtectIDs_forCDAsync supplies no array, and it is
        ''' not read.
        ''' </summary>
        Private Function OnBeginGet_ProtectIDs_forCD(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginGet_ProtectIDs_forCD(callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Stores the reply as element 0 for the event arguments.
        ''' </summary>
        Private Function OnEndGet_ProtectIDs_forCD(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of ProtectIDList) = Me.EndGet_ProtectIDs_forCD(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGet_ProtectIDs_forCDCompleted(ByVal state As Object)
            If (Not (Me.Get_ProtectIDs_forCDCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Get_ProtectIDs_forCDCompleted(Me, New Get_ProtectIDs_forCDCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Get_ProtectIDs_forCDAsync()
            Me.Get_ProtectIDs_forCDAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the call with Nothing for the argument array.
        ''' </summary>
        Public Overloads Sub Get_ProtectIDs_forCDAsync(ByVal userState As Object)
            If (Me.onBeginGet_ProtectIDs_forCDDelegate Is Nothing) Then
                Me.onBeginGet_ProtectIDs_forCDDelegate = AddressOf Me.OnBeginGet_ProtectIDs_forCD
            End If
            If (Me.onEndGet_ProtectIDs_forCDDelegate Is Nothing) Then
                Me.onEndGet_ProtectIDs_forCDDelegate = AddressOf Me.OnEndGet_ProtectIDs_forCD
            End If
            If (Me.onGet_ProtectIDs_forCDCompletedDelegate Is Nothing) Then
                Me.onGet_ProtectIDs_forCDCompletedDelegate = AddressOf Me.OnGet_ProtectIDs_forCDCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGet_ProtectIDs_forCDDelegate, Nothing, Me.onEndGet_ProtectIDs_forCDDelegate, Me.onGet_ProtectIDs_forCDCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends rootUrl and blocks for an Integer reply.
        ''' </summary>
        Public Function Update_T_DownloadServerFileInfo(ByVal rootUrl As String) As Integer Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Update_T_DownloadServerFileInfo
            Return MyBase.Channel.Update_T_DownloadServerFileInfo(rootUrl)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdate_T_DownloadServerFileInfo(ByVal rootUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginUpdate_T_DownloadServerFileInfo
            Return MyBase.Channel.BeginUpdate_T_DownloadServerFileInfo(rootUrl, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Integer for an IAsyncResult from BeginUpdate_T_DownloadServerFileInfo;
        ''' failures are thrown here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdate_T_DownloadServerFileInfo(ByVal result As System.IAsyncResult) As Integer Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndUpdate_T_DownloadServerFileInfo
            Return MyBase.Channel.EndUpdate_T_DownloadServerFileInfo(result)
        End Function
        
        ''' <summary>
        ''' Index 0 carries rootUrl as a String.
        ''' </summary>
        Private Function OnBeginUpdate_T_DownloadServerFileInfo(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim rootUrl As String = CType(inValues(0),String)
            Return Me.BeginUpdate_T_DownloadServerFileInfo(rootUrl, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Boxes the Integer into the single result element.
        ''' </summary>
        Private Function OnEndUpdate_T_DownloadServerFileInfo(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Integer = Me.EndUpdate_T_DownloadServerFileInfo(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnUpdate_T_DownloadServerFileInfoCompleted(ByVal state As Object)
            If (Not (Me.Update_T_DownloadServerFileInfoCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Update_T_DownloadServerFileInfoCompleted(Me, New Update_T_DownloadServerFileInfoCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Update_T_DownloadServerFileInfoAsync(ByVal rootUrl As String)
            Me.Update_T_DownloadServerFileInfoAsync(rootUrl, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the three adapters on the first call and queues {rootUrl}.
        ''' </summary>
        Public Overloads Sub Update_T_DownloadServerFileInfoAsync(ByVal rootUrl As String, ByVal userState As Object)
            If (Me.onBeginUpdate_T_DownloadServerFileInfoDelegate Is Nothing) Then
                Me.onBeginUpdate_T_DownloadServerFileInfoDelegate = AddressOf Me.OnBeginUpdate_T_DownloadServerFileInfo
            End If
            If (Me.onEndUpdate_T_DownloadServerFileInfoDelegate Is Nothing) Then
                Me.onEndUpdate_T_DownloadServerFileInfoDelegate = AddressOf Me.OnEndUpdate_T_DownloadServerFileInfo
            End If
            If (Me.onUpdate_T_DownloadServerFileInfoCompletedDelegate Is Nothing) Then
                Me.onUpdate_T_DownloadServerFileInfoCompletedDelegate = AddressOf Me.OnUpdate_T_DownloadServerFileInfoCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginUpdate_T_DownloadServerFileInfoDelegate, New Object() {rootUrl}, Me.onEndUpdate_T_DownloadServerFileInfoDelegate, Me.onUpdate_T_DownloadServerFileInfoCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends SeihinID and version and blocks for a Boolean.
        ''' </summary>
        Public Function VersionNotification(ByVal SeihinID As Integer, ByVal version As String) As Boolean Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.VersionNotification
            Return MyBase.Channel.VersionNotification(SeihinID, version)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginVersionNotification(ByVal SeihinID As Integer, ByVal version As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginVersionNotification
            Return MyBase.Channel.BeginVersionNotification(SeihinID, version, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Boolean for the given IAsyncResult, blocking until the reply is in.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndVersionNotification(ByVal result As System.IAsyncResult) As Boolean Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndVersionNotification
            Return MyBase.Channel.EndVersionNotification(result)
        End Function
        
        ''' <summary>
        ''' Index 0 is the Integer SeihinID and index 1 the String version;
        ''' VersionNotificationAsync(8, v) builds {8, v} for this adapter.
        ''' </summary>
        Private Function OnBeginVersionNotification(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SeihinID As Integer = CType(inValues(0),Integer)
            Dim version As String = CType(inValues(1),String)
            Return Me.BeginVersionNotification(SeihinID, version, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' A False reply and a failed call can be told apart in the event: the first gives a boxed
        ''' False, the second a Nothing results array with e.Error set.
        ''' </summary>
        Private Function OnEndVersionNotification(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndVersionNotification(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnVersionNotificationCompleted(ByVal state As Object)
            If (Not (Me.VersionNotificationCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent VersionNotificationCompleted(Me, New VersionNotificationCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub VersionNotificationAsync(ByVal SeihinID As Integer, ByVal version As String)
            Me.VersionNotificationAsync(SeihinID, version, Nothing)
        End Sub
        
        ''' <summary>
        ''' Fills missing adapters and queues {SeihinID, version}.
        ''' </summary>
        Public Overloads Sub VersionNotificationAsync(ByVal SeihinID As Integer, ByVal version As String, ByVal userState As Object)
            If (Me.onBeginVersionNotificationDelegate Is Nothing) Then
                Me.onBeginVersionNotificationDelegate = AddressOf Me.OnBeginVersionNotification
            End If
            If (Me.onEndVersionNotificationDelegate Is Nothing) Then
                Me.onEndVersionNotificationDelegate = AddressOf Me.OnEndVersionNotification
            End If
            If (Me.onVersionNotificationCompletedDelegate Is Nothing) Then
                Me.onVersionNotificationCompletedDelegate = AddressOf Me.OnVersionNotificationCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginVersionNotificationDelegate, New Object() {SeihinID, version}, Me.onEndVersionNotificationDelegate, Me.onVersionNotificationCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends rootUrl, an Integer count and a Boolean flag, blocking for a List(Of
        ''' KoshinFileResult); the count is forwarded without any bounds check here.
        ''' </summary>
        Public Function Update_T_DownloadServerFileInfoWithVerCheck(ByVal rootUrl As String, ByVal VerCheckCount As Integer, ByVal DeleteOldVerFileFlag As Boolean) As System.Collections.Generic.List(Of KoshinFileResult) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Update_T_DownloadServerFileInfoWithVerCheck
            Return MyBase.Channel.Update_T_DownloadServerFileInfoWithVerCheck(rootUrl, VerCheckCount, DeleteOldVerFileFlag)
        End Function
        
        ''' <summary>
        ''' Non-blocking form; the three inputs are sent in the declared order.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdate_T_DownloadServerFileInfoWithVerCheck(ByVal rootUrl As String, ByVal VerCheckCount As Integer, ByVal DeleteOldVerFileFlag As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginUpdate_T_DownloadServerFileInfoWithVerCheck
            Return MyBase.Channel.BeginUpdate_T_DownloadServerFileInfoWithVerCheck(rootUrl, VerCheckCount, DeleteOldVerFileFlag, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdate_T_DownloadServerFileInfoWithVerCheck(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of KoshinFileResult) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndUpdate_T_DownloadServerFileInfoWithVerCheck
            Return MyBase.Channel.EndUpdate_T_DownloadServerFileInfoWithVerCheck(result)
        End Function
        
        ''' <summary>
        ''' Unpacks three positional values of three types; for {rootUrl, 3, True}, VerCheckCount is
        ''' 3 and DeleteOldVerFileFlag is True. The array is Object(), so the compiler would not
        ''' catch a swap of indexes 1 and 2.
        ''' </summary>
        Private Function OnBeginUpdate_T_DownloadServerFileInfoWithVerCheck(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim rootUrl As String = CType(inValues(0),String)
            Dim VerCheckCount As Integer = CType(inValues(1),Integer)
            Dim DeleteOldVerFileFlag As Boolean = CType(inValues(2),Boolean)
            Return Me.BeginUpdate_T_DownloadServerFileInfoWithVerCheck(rootUrl, VerCheckCount, DeleteOldVerFileFlag, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the KoshinFileResult list as the single result element.
        ''' </summary>
        Private Function OnEndUpdate_T_DownloadServerFileInfoWithVerCheck(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of KoshinFileResult) = Me.EndUpdate_T_DownloadServerFileInfoWithVerCheck(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnUpdate_T_DownloadServerFileInfoWithVerCheckCompleted(ByVal state As Object)
            If (Not (Me.Update_T_DownloadServerFileInfoWithVerCheckCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Update_T_DownloadServerFileInfoWithVerCheckCompleted(Me, New Update_T_DownloadServerFileInfoWithVerCheckCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Update_T_DownloadServerFileInfoWithVerCheckAsync(ByVal rootUrl As String, ByVal VerCheckCount As Integer, ByVal DeleteOldVerFileFlag As Boolean)
            Me.Update_T_DownloadServerFileInfoWithVerCheckAsync(rootUrl, VerCheckCount, DeleteOldVerFileFlag, Nothing)
        End Sub
        
        ''' <summary>
        ''' Queues the three inputs in the order OnBeginUpdate_T_DownloadServerFileInfoWithVerCheck
        ''' unpacks them.
        ''' </summary>
        Public Overloads Sub Update_T_DownloadServerFileInfoWithVerCheckAsync(ByVal rootUrl As String, ByVal VerCheckCount As Integer, ByVal DeleteOldVerFileFlag As Boolean, ByVal userState As Object)
            If (Me.onBeginUpdate_T_DownloadServerFileInfoWithVerCheckDelegate Is Nothing) Then
                Me.onBeginUpdate_T_DownloadServerFileInfoWithVerCheckDelegate = AddressOf Me.OnBeginUpdate_T_DownloadServerFileInfoWithVerCheck
            End If
            If (Me.onEndUpdate_T_DownloadServerFileInfoWithVerCheckDelegate Is Nothing) Then
                Me.onEndUpdate_T_DownloadServerFileInfoWithVerCheckDelegate = AddressOf Me.OnEndUpdate_T_DownloadServerFileInfoWithVerCheck
            End If
            If (Me.onUpdate_T_DownloadServerFileInfoWithVerCheckCompletedDelegate Is Nothing) Then
                Me.onUpdate_T_DownloadServerFileInfoWithVerCheckCompletedDelegate = AddressOf Me.OnUpdate_T_DownloadServerFileInfoWithVerCheckCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginUpdate_T_DownloadServerFileInfoWithVerCheckDelegate, New Object() {rootUrl, VerCheckCount, DeleteOldVerFileFlag}, Me.onEndUpdate_T_DownloadServerFileInfoWithVerCheckDelegate, Me.onUpdate_T_DownloadServerFileInfoWithVerCheckCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends two Strings and two Booleans and blocks for a List(Of KoshinFileResult). The two
        ''' flags sit side by side, so argument order alone keeps DeleteFileFlag and
        ''' DeleteOldVerFileFlag apart.
        ''' </summary>
        Public Function Delete_T_DownloadServerFileInfo(ByVal rootUrl As String, ByVal FileName As String, ByVal DeleteFileFlag As Boolean, ByVal DeleteOldVerFileFlag As Boolean) As System.Collections.Generic.List(Of KoshinFileResult) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.Delete_T_DownloadServerFileInfo
            Return MyBase.Channel.Delete_T_DownloadServerFileInfo(rootUrl, FileName, DeleteFileFlag, DeleteOldVerFileFlag)
        End Function
        
        ''' <summary>
        ''' Starts the delete request without blocking; the result list comes from
        ''' EndDelete_T_DownloadServerFileInfo.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginDelete_T_DownloadServerFileInfo(ByVal rootUrl As String, ByVal FileName As String, ByVal DeleteFileFlag As Boolean, ByVal DeleteOldVerFileFlag As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginDelete_T_DownloadServerFileInfo
            Return MyBase.Channel.BeginDelete_T_DownloadServerFileInfo(rootUrl, FileName, DeleteFileFlag, DeleteOldVerFileFlag, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndDelete_T_DownloadServerFileInfo(ByVal result As System.IAsyncResult) As System.Collections.Generic.List(Of KoshinFileResult) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndDelete_T_DownloadServerFileInfo
            Return MyBase.Channel.EndDelete_T_DownloadServerFileInfo(result)
        End Function
        
        ''' <summary>
        ''' Reads rootUrl, FileName, DeleteFileFlag and DeleteOldVerFileFlag from indexes 0 to 3;
        ''' with {rootUrl, name, True, False}, only DeleteFileFlag is True.
        ''' </summary>
        Private Function OnBeginDelete_T_DownloadServerFileInfo(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim rootUrl As String = CType(inValues(0),String)
            Dim FileName As String = CType(inValues(1),String)
            Dim DeleteFileFlag As Boolean = CType(inValues(2),Boolean)
            Dim DeleteOldVerFileFlag As Boolean = CType(inValues(3),Boolean)
            Return Me.BeginDelete_T_DownloadServerFileInfo(rootUrl, FileName, DeleteFileFlag, DeleteOldVerFileFlag, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The KoshinFileResult list becomes element 0 of the result array.
        ''' </summary>
        Private Function OnEndDelete_T_DownloadServerFileInfo(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Collections.Generic.List(Of KoshinFileResult) = Me.EndDelete_T_DownloadServerFileInfo(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnDelete_T_DownloadServerFileInfoCompleted(ByVal state As Object)
            If (Not (Me.Delete_T_DownloadServerFileInfoCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent Delete_T_DownloadServerFileInfoCompleted(Me, New Delete_T_DownloadServerFileInfoCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub Delete_T_DownloadServerFileInfoAsync(ByVal rootUrl As String, ByVal FileName As String, ByVal DeleteFileFlag As Boolean, ByVal DeleteOldVerFileFlag As Boolean)
            Me.Delete_T_DownloadServerFileInfoAsync(rootUrl, FileName, DeleteFileFlag, DeleteOldVerFileFlag, Nothing)
        End Sub
        
        ''' <summary>
        ''' Places the four inputs in the exact order OnBeginDelete_T_DownloadServerFileInfo reads
        ''' them; the two Boolean slots cannot be told apart by type.
        ''' </summary>
        Public Overloads Sub Delete_T_DownloadServerFileInfoAsync(ByVal rootUrl As String, ByVal FileName As String, ByVal DeleteFileFlag As Boolean, ByVal DeleteOldVerFileFlag As Boolean, ByVal userState As Object)
            If (Me.onBeginDelete_T_DownloadServerFileInfoDelegate Is Nothing) Then
                Me.onBeginDelete_T_DownloadServerFileInfoDelegate = AddressOf Me.OnBeginDelete_T_DownloadServerFileInfo
            End If
            If (Me.onEndDelete_T_DownloadServerFileInfoDelegate Is Nothing) Then
                Me.onEndDelete_T_DownloadServerFileInfoDelegate = AddressOf Me.OnEndDelete_T_DownloadServerFileInfo
            End If
            If (Me.onDelete_T_DownloadServerFileInfoCompletedDelegate Is Nothing) Then
                Me.onDelete_T_DownloadServerFileInfoCompletedDelegate = AddressOf Me.OnDelete_T_DownloadServerFileInfoCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginDelete_T_DownloadServerFileInfoDelegate, New Object() {rootUrl, FileName, DeleteFileFlag, DeleteOldVerFileFlag}, Me.onEndDelete_T_DownloadServerFileInfoDelegate, Me.onDelete_T_DownloadServerFileInfoCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends UserKoyukey and blnLicenseUsed and blocks for a ProtectInfo.
        ''' </summary>
        Public Function GetProtectInfoByKoyukeyWithLicenseUsed(ByVal UserKoyukey As String, ByVal blnLicenseUsed As Boolean) As ProtectInfo Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.GetProtectInfoByKoyukeyWithLicenseUsed
            Return MyBase.Channel.GetProtectInfoByKoyukeyWithLicenseUsed(UserKoyukey, blnLicenseUsed)
        End Function
        
        ''' <summary>
        ''' Non-blocking form of the same lookup.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProtectInfoByKoyukeyWithLicenseUsed(ByVal UserKoyukey As String, ByVal blnLicenseUsed As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGetProtectInfoByKoyukeyWithLicenseUsed
            Return MyBase.Channel.BeginGetProtectInfoByKoyukeyWithLicenseUsed(UserKoyukey, blnLicenseUsed, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProtectInfoByKoyukeyWithLicenseUsed(ByVal result As System.IAsyncResult) As ProtectInfo Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGetProtectInfoByKoyukeyWithLicenseUsed
            Return MyBase.Channel.EndGetProtectInfoByKoyukeyWithLicenseUsed(result)
        End Function
        
        ''' <summary>
        ''' Index 0 is the String and index 1 the Boolean.
        ''' </summary>
        Private Function OnBeginGetProtectInfoByKoyukeyWithLicenseUsed(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim UserKoyukey As String = CType(inValues(0),String)
            Dim blnLicenseUsed As Boolean = CType(inValues(1),Boolean)
            Return Me.BeginGetProtectInfoByKoyukeyWithLicenseUsed(UserKoyukey, blnLicenseUsed, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The ProtectInfo reply, possibly Nothing, is the single result element.
        ''' </summary>
        Private Function OnEndGetProtectInfoByKoyukeyWithLicenseUsed(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ProtectInfo = Me.EndGetProtectInfoByKoyukeyWithLicenseUsed(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetProtectInfoByKoyukeyWithLicenseUsedCompleted(ByVal state As Object)
            If (Not (Me.GetProtectInfoByKoyukeyWithLicenseUsedCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProtectInfoByKoyukeyWithLicenseUsedCompleted(Me, New GetProtectInfoByKoyukeyWithLicenseUsedCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub GetProtectInfoByKoyukeyWithLicenseUsedAsync(ByVal UserKoyukey As String, ByVal blnLicenseUsed As Boolean)
            Me.GetProtectInfoByKoyukeyWithLicenseUsedAsync(UserKoyukey, blnLicenseUsed, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the adapters if missing and queues {UserKoyukey, blnLicenseUsed}.
        ''' </summary>
        Public Overloads Sub GetProtectInfoByKoyukeyWithLicenseUsedAsync(ByVal UserKoyukey As String, ByVal blnLicenseUsed As Boolean, ByVal userState As Object)
            If (Me.onBeginGetProtectInfoByKoyukeyWithLicenseUsedDelegate Is Nothing) Then
                Me.onBeginGetProtectInfoByKoyukeyWithLicenseUsedDelegate = AddressOf Me.OnBeginGetProtectInfoByKoyukeyWithLicenseUsed
            End If
            If (Me.onEndGetProtectInfoByKoyukeyWithLicenseUsedDelegate Is Nothing) Then
                Me.onEndGetProtectInfoByKoyukeyWithLicenseUsedDelegate = AddressOf Me.OnEndGetProtectInfoByKoyukeyWithLicenseUsed
            End If
            If (Me.onGetProtectInfoByKoyukeyWithLicenseUsedCompletedDelegate Is Nothing) Then
                Me.onGetProtectInfoByKoyukeyWithLicenseUsedCompletedDelegate = AddressOf Me.OnGetProtectInfoByKoyukeyWithLicenseUsedCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGetProtectInfoByKoyukeyWithLicenseUsedDelegate, New Object() {UserKoyukey, blnLicenseUsed}, Me.onEndGetProtectInfoByKoyukeyWithLicenseUsedDelegate, Me.onGetProtectInfoByKoyukeyWithLicenseUsedCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Lookup by a single String that returns ProtectInfo; it differs from the previous
        ''' operation only in having no blnLicenseUsed input.
        ''' </summary>
        Public Function GetProtectInfoByKoyukey(ByVal UserKoyukey As String) As ProtectInfo Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.GetProtectInfoByKoyukey
            Return MyBase.Channel.GetProtectInfoByKoyukey(UserKoyukey)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProtectInfoByKoyukey(ByVal UserKoyukey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginGetProtectInfoByKoyukey
            Return MyBase.Channel.BeginGetProtectInfoByKoyukey(UserKoyukey, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the ProtectInfo for the given IAsyncResult, or throws if the call failed.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProtectInfoByKoyukey(ByVal result As System.IAsyncResult) As ProtectInfo Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndGetProtectInfoByKoyukey
            Return MyBase.Channel.EndGetProtectInfoByKoyukey(result)
        End Function
        
        ''' <summary>
        ''' Unpacks the one String from index 0.
        ''' </summary>
        Private Function OnBeginGetProtectInfoByKoyukey(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim UserKoyukey As String = CType(inValues(0),String)
            Return Me.BeginGetProtectInfoByKoyukey(UserKoyukey, callback, asyncState)
        End Function
        
        Private Function OnEndGetProtectInfoByKoyukey(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ProtectInfo = Me.EndGetProtectInfoByKoyukey(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetProtectInfoByKoyukeyCompleted(ByVal state As Object)
            If (Not (Me.GetProtectInfoByKoyukeyCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProtectInfoByKoyukeyCompleted(Me, New GetProtectInfoByKoyukeyCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub GetProtectInfoByKoyukeyAsync(ByVal UserKoyukey As String)
            Me.GetProtectInfoByKoyukeyAsync(UserKoyukey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Queues {UserKoyukey} after creating any missing adapters.
        ''' </summary>
        Public Overloads Sub GetProtectInfoByKoyukeyAsync(ByVal UserKoyukey As String, ByVal userState As Object)
            If (Me.onBeginGetProtectInfoByKoyukeyDelegate Is Nothing) Then
                Me.onBeginGetProtectInfoByKoyukeyDelegate = AddressOf Me.OnBeginGetProtectInfoByKoyukey
            End If
            If (Me.onEndGetProtectInfoByKoyukeyDelegate Is Nothing) Then
                Me.onEndGetProtectInfoByKoyukeyDelegate = AddressOf Me.OnEndGetProtectInfoByKoyukey
            End If
            If (Me.onGetProtectInfoByKoyukeyCompletedDelegate Is Nothing) Then
                Me.onGetProtectInfoByKoyukeyCompletedDelegate = AddressOf Me.OnGetProtectInfoByKoyukeyCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGetProtectInfoByKoyukeyDelegate, New Object() {UserKoyukey}, Me.onEndGetProtectInfoByKoyukeyDelegate, Me.onGetProtectInfoByKoyukeyCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends UserKoyukey, Account and Password exactly as given and blocks for the ProtectInfo
        ''' reply. All three are Strings, so only their position tells them apart.
        ''' </summary>
        Public Function TourokuKoyukey(ByVal UserKoyukey As String, ByVal Account As String, ByVal Password As String) As ProtectInfo Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.TourokuKoyukey
            Return MyBase.Channel.TourokuKoyukey(UserKoyukey, Account, Password)
        End Function
        
        ''' <summary>
        ''' Non-blocking form; the three Strings are forwarded in the declared order.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginTourokuKoyukey(ByVal UserKoyukey As String, ByVal Account As String, ByVal Password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginTourokuKoyukey
            Return MyBase.Channel.BeginTourokuKoyukey(UserKoyukey, Account, Password, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndTourokuKoyukey(ByVal result As System.IAsyncResult) As ProtectInfo Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndTourokuKoyukey
            Return MyBase.Channel.EndTourokuKoyukey(result)
        End Function
        
        ''' <summary>
        ''' Unpacks the three Strings from indexes 0, 1 and 2. A reorder in TourokuKoyukeyAsync
        ''' would compile and run while sending Account and Password in the wrong slots.
        ''' </summary>
        Private Function OnBeginTourokuKoyukey(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim UserKoyukey As String = CType(inValues(0),String)
            Dim Account As String = CType(inValues(1),String)
            Dim Password As String = CType(inValues(2),String)
            Return Me.BeginTourokuKoyukey(UserKoyukey, Account, Password, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Stores the ProtectInfo reply as element 0.
        ''' </summary>
        Private Function OnEndTourokuKoyukey(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ProtectInfo = Me.EndTourokuKoyukey(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnTourokuKoyukeyCompleted(ByVal state As Object)
            If (Not (Me.TourokuKoyukeyCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent TourokuKoyukeyCompleted(Me, New TourokuKoyukeyCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub TourokuKoyukeyAsync(ByVal UserKoyukey As String, ByVal Account As String, ByVal Password As String)
            Me.TourokuKoyukeyAsync(UserKoyukey, Account, Password, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds adapters on demand, then queues {UserKoyukey, Account, Password}.
        ''' </summary>
        Public Overloads Sub TourokuKoyukeyAsync(ByVal UserKoyukey As String, ByVal Account As String, ByVal Password As String, ByVal userState As Object)
            If (Me.onBeginTourokuKoyukeyDelegate Is Nothing) Then
                Me.onBeginTourokuKoyukeyDelegate = AddressOf Me.OnBeginTourokuKoyukey
            End If
            If (Me.onEndTourokuKoyukeyDelegate Is Nothing) Then
                Me.onEndTourokuKoyukeyDelegate = AddressOf Me.OnEndTourokuKoyukey
            End If
            If (Me.onTourokuKoyukeyCompletedDelegate Is Nothing) Then
                Me.onTourokuKoyukeyCompletedDelegate = AddressOf Me.OnTourokuKoyukeyCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginTourokuKoyukeyDelegate, New Object() {UserKoyukey, Account, Password}, Me.onEndTourokuKoyukeyDelegate, Me.onTourokuKoyukeyCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocks for a Nullable(Of Boolean), so callers must handle three outcomes: True, False,
        ''' or no value.
        ''' </summary>
        Public Function ReleaseProtectByKoyukey(ByVal UserKoyukey As String) As System.Nullable(Of Boolean) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.ReleaseProtectByKoyukey
            Return MyBase.Channel.ReleaseProtectByKoyukey(UserKoyukey)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginReleaseProtectByKoyukey(ByVal UserKoyukey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginReleaseProtectByKoyukey
            Return MyBase.Channel.BeginReleaseProtectByKoyukey(UserKoyukey, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Nullable(Of Boolean) for the given IAsyncResult; a failure is thrown rather
        ''' than returned as an empty value.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndReleaseProtectByKoyukey(ByVal result As System.IAsyncResult) As System.Nullable(Of Boolean) Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndReleaseProtectByKoyukey
            Return MyBase.Channel.EndReleaseProtectByKoyukey(result)
        End Function
        
        ''' <summary>
        ''' Unpacks the one String from index 0.
        ''' </summary>
        Private Function OnBeginReleaseProtectByKoyukey(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim UserKoyukey As String = CType(inValues(0),String)
            Return Me.BeginReleaseProtectByKoyukey(UserKoyukey, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Storing the Nullable into Object() boxes it: no value becomes Nothing, and a value
        ''' becomes a boxed Boolean. A False reply gives {False}, while an empty reply gives
        ''' {Nothing}.
        ''' </summary>
        Private Function OnEndReleaseProtectByKoyukey(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As System.Nullable(Of Boolean) = Me.EndReleaseProtectByKoyukey(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnReleaseProtectByKoyukeyCompleted(ByVal state As Object)
            If (Not (Me.ReleaseProtectByKoyukeyCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent ReleaseProtectByKoyukeyCompleted(Me, New ReleaseProtectByKoyukeyCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub ReleaseProtectByKoyukeyAsync(ByVal UserKoyukey As String)
            Me.ReleaseProtectByKoyukeyAsync(UserKoyukey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates missing adapters and queues {UserKoyukey}.
        ''' </summary>
        Public Overloads Sub ReleaseProtectByKoyukeyAsync(ByVal UserKoyukey As String, ByVal userState As Object)
            If (Me.onBeginReleaseProtectByKoyukeyDelegate Is Nothing) Then
                Me.onBeginReleaseProtectByKoyukeyDelegate = AddressOf Me.OnBeginReleaseProtectByKoyukey
            End If
            If (Me.onEndReleaseProtectByKoyukeyDelegate Is Nothing) Then
                Me.onEndReleaseProtectByKoyukeyDelegate = AddressOf Me.OnEndReleaseProtectByKoyukey
            End If
            If (Me.onReleaseProtectByKoyukeyCompletedDelegate Is Nothing) Then
                Me.onReleaseProtectByKoyukeyCompletedDelegate = AddressOf Me.OnReleaseProtectByKoyukeyCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginReleaseProtectByKoyukeyDelegate, New Object() {UserKoyukey}, Me.onEndReleaseProtectByKoyukeyDelegate, Me.onReleaseProtectByKoyukeyCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Call with no parameters that blocks for an Integer reply.
        ''' </summary>
        Public Function CheckCloudLicenseOnline() As Integer Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.CheckCloudLicenseOnline
            Return MyBase.Channel.CheckCloudLicenseOnline
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginCheckCloudLicenseOnline(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.BeginCheckCloudLicenseOnline
            Return MyBase.Channel.BeginCheckCloudLicenseOnline(callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Integer for the given IAsyncResult, blocking until it arrives.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndCheckCloudLicenseOnline(ByVal result As System.IAsyncResult) As Integer Implements DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1.EndCheckCloudLicenseOnline
            Return MyBase.Channel.EndCheckCloudLicenseOnline(result)
        End Function
        
        ''' <summary>
        ''' Ignores inValues, which CheckCloudLicenseOnlineAsync sets to Nothing.
        ''' </summary>
        Private Function OnBeginCheckCloudLicenseOnline(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginCheckCloudLicenseOnline(callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Boxes the Integer as the single result; 0 is a valid stored value and differs from a
        ''' Nothing results array after a failure.
        ''' </summary>
        Private Function OnEndCheckCloudLicenseOnline(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Integer = Me.EndCheckCloudLicenseOnline(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Follows the same pattern as the other completion adapters: it tests for subscribers,
        ''' casts the posted state, and raises the event with the results, error, cancelled flag and
        ''' user state.
        ''' </summary>
        Private Sub OnCheckCloudLicenseOnlineCompleted(ByVal state As Object)
            If (Not (Me.CheckCloudLicenseOnlineCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.IService1).InvokeAsyncCompletedEventArgs)
                RaiseEvent CheckCloudLicenseOnlineCompleted(Me, New CheckCloudLicenseOnlineCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub CheckCloudLicenseOnlineAsync()
            Me.CheckCloudLicenseOnlineAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the adapters if missing and starts the call with no parameters; the result
        ''' arrives only through CheckCloudLicenseOnlineCompleted.
        ''' </summary>
        Public Overloads Sub CheckCloudLicenseOnlineAsync(ByVal userState As Object)
            If (Me.onBeginCheckCloudLicenseOnlineDelegate Is Nothing) Then
                Me.onBeginCheckCloudLicenseOnlineDelegate = AddressOf Me.OnBeginCheckCloudLicenseOnline
            End If
            If (Me.onEndCheckCloudLicenseOnlineDelegate Is Nothing) Then
                Me.onEndCheckCloudLicenseOnlineDelegate = AddressOf Me.OnEndCheckCloudLicenseOnline
            End If
            If (Me.onCheckCloudLicenseOnlineCompletedDelegate Is Nothing) Then
                Me.onCheckCloudLicenseOnlineCompletedDelegate = AddressOf Me.OnCheckCloudLicenseOnlineCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginCheckCloudLicenseOnlineDelegate, Nothing, Me.onEndCheckCloudLicenseOnlineDelegate, Me.onCheckCloudLicenseOnlineCompletedDelegate, userState)
        End Sub
    End Class
    
End Namespace
