' Defines the data contracts exchanged with a remote service: download file entries, protect-file
' bundles, protect ID entries, update-file results, protection and license info, and file rows.
' Each class pairs private backing fields with public properties marked as data members, and the
' DataContractSerializer reads and writes through those properties. Every setter stores a value
' only when it differs from the current one, then raises PropertyChanged so bound listeners can
' react. Members the client does not declare are kept in ExtensionData, so they survive a
' read-modify-write round trip back to the service. The classes share no state;
' DownLoadProtectFile only holds lists of T000, T010 and T020 values.
Option Strict On
Option Explicit On


Namespace DORVEVIA.Maintenance.H2Cloud_ServiceReference
    
    ''' <summary>
    ''' The wire name comes from the Name setting, not the class name, so renaming the class does
    ''' not change what the service sees. Serializable and the OptionalField markers also let
    ''' formatter-based serializers handle it. DebuggerStepThrough makes the debugger step over
    ''' these accessors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="DownLoadFile", [Namespace]:="http://schemas.datacontract.org/2004/07/H2MasterDataService"),  _
     System.SerializableAttribute()>  _
    Public Class DownLoadFile
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps this out of formatter-based serialization. Unknown members are
        ''' carried only on the data contract path, through IExtensibleDataObject.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a formatter-based deserializer accept a stream that lacks this field,
        ''' which then keeps its default of 0. The same marker is on every data field in these
        ''' classes.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ClientPathField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DownLoadFilePathField As String
        
        ''' <summary>
        ''' Nullable, so "no size" (Nothing) stays distinct from a size of 0. A new instance starts
        ''' as Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DownLoadFileSizeField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Defaults to False, so a payload that omits it reads the same as one that sends False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ListTaisyoField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RootUrlField As String
        
        ''' <summary>
        ''' Browsable(False) hides this from property grids. On read, the serializer fills it with
        ''' members this class does not declare, and it writes them back on the next send.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                ' Assigned directly, without the change test or notification that the data members
                ' use.
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The serializer goes through these DataMember properties. The private fields are not data
        ''' members, so the contract path never touches them directly.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CD() As Integer
            Get
                Return Me.CDField
            End Get
            Set
                ' Integers compare by value. On a new instance CD is 0, so assigning 0 does
                ' nothing, while assigning 5 stores it and raises PropertyChanged("CD") once; a
                ' second 5 is filtered out.
                If (Me.CDField.Equals(value) <> true) Then
                    Me.CDField = value
                    ' The string must match the property name exactly, because listeners match on
                    ' it. Renaming the property without changing this string silently breaks
                    ' notifications.
                    Me.RaisePropertyChanged("CD")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ClientPath() As String
            Get
                Return Me.ClientPathField
            End Get
            Set
                ' Strings are compared by reference, not content. If ClientPath holds "a" and a
                ' different instance that also reads "a" is assigned, the field is replaced and
                ' the event still fires. Assigning Nothing over Nothing raises nothing.
                If (Object.ReferenceEquals(Me.ClientPathField, value) <> true) Then
                    Me.ClientPathField = value
                    Me.RaisePropertyChanged("ClientPath")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DownLoadFilePath() As String
            Get
                Return Me.DownLoadFilePathField
            End Get
            Set
                ' Same reference test as ClientPath. A caller that builds an equal path string on
                ' each assignment triggers a notification every time.
                If (Object.ReferenceEquals(Me.DownLoadFilePathField, value) <> true) Then
                    Me.DownLoadFilePathField = value
                    Me.RaisePropertyChanged("DownLoadFilePath")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DownLoadFileSize() As System.Nullable(Of Integer)
            Get
                Return Me.DownLoadFileSizeField
            End Get
            Set
                ' Nullable Equals checks HasValue before the value. Nothing to Nothing counts as
                ' equal and is skipped, but Nothing to 0 is unequal. So assigning 0 on a new
                ' instance does raise the event here, unlike CD.
                If (Me.DownLoadFileSizeField.Equals(value) <> true) Then
                    Me.DownLoadFileSizeField = value
                    Me.RaisePropertyChanged("DownLoadFileSize")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ListTaisyo() As Boolean
            Get
                Return Me.ListTaisyoField
            End Get
            Set
                ' Booleans compare by value. Assigning False on a new instance is a no-op;
                ' assigning True raises PropertyChanged once, and a second True raises nothing.
                If (Me.ListTaisyoField.Equals(value) <> true) Then
                    Me.ListTaisyoField = value
                    Me.RaisePropertyChanged("ListTaisyo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RootUrl() As String
            Get
                Return Me.RootUrlField
            End Get
            Set
                ' Stored as given; this class does no format check on the value.
                If (Object.ReferenceEquals(Me.RootUrlField, value) <> true) Then
                    Me.RootUrlField = value
                    Me.RaisePropertyChanged("RootUrl")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners attach here. VB backs the event with the hidden PropertyChangedEvent field
        ''' that RaisePropertyChanged reads.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so derived classes can notify for their own properties through the same path
        ''' as the setters.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The delegate is copied first. A handler removed on another thread between the check
            ' and the call therefore cannot leave a null delegate to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the delegate is Nothing and the call is skipped, so setters also
            ' work on objects that nobody observes.
            If (Not (propertyChanged) Is Nothing) Then
                ' The sender is this instance. Handlers run synchronously on the setter's thread
                ' before the setter returns.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Groups three typed lists with an error message under its own contract name. A list the
    ''' payload omits stays Nothing, so readers must check it before iterating.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="DownLoadProtectFile", [Namespace]:="http://schemas.datacontract.org/2004/07/H2MasterDataService"),  _
     System.SerializableAttribute()>  _
    Public Class DownLoadProtectFile
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' List setters compare references. Adding or removing items in the current list raises no
        ''' PropertyChanged; only assigning a different list instance does.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private lstT000Field As System.Collections.Generic.List(Of T000)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private lstT010Field As System.Collections.Generic.List(Of T010)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private lstT020Field As System.Collections.Generic.List(Of T020)
        
        ''' <summary>
        ''' Plain stored text. Nothing in this class sets it or ties it to whether the lists are
        ''' filled.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private strErrMessageField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property lstT000() As System.Collections.Generic.List(Of T000)
            Get
                ' The getter returns the stored list itself, so edits made through it change this
                ' object directly.
                Return Me.lstT000Field
            End Get
            Set
                ' Assigning the same list instance back, even after editing its contents, counts
                ' as no change and notifies nobody.
                If (Object.ReferenceEquals(Me.lstT000Field, value) <> true) Then
                    Me.lstT000Field = value
                    Me.RaisePropertyChanged("lstT000")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property lstT010() As System.Collections.Generic.List(Of T010)
            Get
                Return Me.lstT010Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.lstT010Field, value) <> true) Then
                    Me.lstT010Field = value
                    Me.RaisePropertyChanged("lstT010")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property lstT020() As System.Collections.Generic.List(Of T020)
            Get
                Return Me.lstT020Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.lstT020Field, value) <> true) Then
                    Me.lstT020Field = value
                    Me.RaisePropertyChanged("lstT020")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property strErrMessage() As String
            Get
                Return Me.strErrMessageField
            End Get
            Set
                If (Object.ReferenceEquals(Me.strErrMessageField, value) <> true) Then
                    Me.strErrMessageField = value
                    Me.RaisePropertyChanged("strErrMessage")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Each class has its own event and helper. A handler attached to one instance hears only
        ''' that instance's setters.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<summary>
    '''保護記号情報
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ProtectIDList", [Namespace]:="http://schemas.datacontract.org/2004/07/H2MasterDataService"),  _
     System.SerializableAttribute()>  _
    Public Class ProtectIDList
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' CyumonID, Hyojijyun and ProtectID are plain Integers defaulting to 0. An entry whose
        ''' payload omits one of them cannot be told apart from one that sent 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CyumonIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HyojiNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HyojijyunField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProtectIDField As Integer
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CyumonID() As Integer
            Get
                Return Me.CyumonIDField
            End Get
            Set
                ' Assigning 3 twice raises PropertyChanged("CyumonID") on the first assignment
                ' only.
                If (Me.CyumonIDField.Equals(value) <> true) Then
                    Me.CyumonIDField = value
                    Me.RaisePropertyChanged("CyumonID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property HyojiName() As String
            Get
                Return Me.HyojiNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.HyojiNameField, value) <> true) Then
                    Me.HyojiNameField = value
                    Me.RaisePropertyChanged("HyojiName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Hyojijyun() As Integer
            Get
                Return Me.HyojijyunField
            End Get
            Set
                ' The value is only stored; nothing in this class sorts or validates by it.
                If (Me.HyojijyunField.Equals(value) <> true) Then
                    Me.HyojijyunField = value
                    Me.RaisePropertyChanged("Hyojijyun")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ProtectID() As Integer
            Get
                Return Me.ProtectIDField
            End Get
            Set
                ' Independent of the ProtectID in ProtectInfo; no code here links the two classes.
                If (Me.ProtectIDField.Equals(value) <> true) Then
                    Me.ProtectIDField = value
                    Me.RaisePropertyChanged("ProtectID")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds a file name, a root string, a count, a type string, a list of file strings and two
    ''' message texts. Any member the payload omits is left at Nothing or 0.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="KoshinFileResult", [Namespace]:="http://schemas.datacontract.org/2004/07/H2MasterDataService"),  _
     System.SerializableAttribute()>  _
    Public Class KoshinFileResult
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FileNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RooturiField As String
        
        ''' <summary>
        ''' Stored separately from aryFile. Nothing here keeps SyoriCount equal to aryFile.Count, so
        ''' the two can disagree.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SyoriCountField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SyoriTypeField As String
        
        ''' <summary>
        ''' Left as Nothing when the payload omits it. An empty list and Nothing are different
        ''' states for a caller to handle.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private aryFileField As System.Collections.Generic.List(Of String)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private strErrMessageField As String
        
        ''' <summary>
        ''' strErrMessage and strMessage are independent. Both may be set at once, and this class
        ''' does not choose between them.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private strMessageField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FileName() As String
            Get
                Return Me.FileNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FileNameField, value) <> true) Then
                    Me.FileNameField = value
                    Me.RaisePropertyChanged("FileName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Rooturi() As String
            Get
                Return Me.RooturiField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RooturiField, value) <> true) Then
                    Me.RooturiField = value
                    Me.RaisePropertyChanged("Rooturi")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SyoriCount() As Integer
            Get
                Return Me.SyoriCountField
            End Get
            Set
                ' Going from 0 to 12 notifies once; assigning 12 again is filtered out by Equals.
                If (Me.SyoriCountField.Equals(value) <> true) Then
                    Me.SyoriCountField = value
                    Me.RaisePropertyChanged("SyoriCount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SyoriType() As String
            Get
                Return Me.SyoriTypeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SyoriTypeField, value) <> true) Then
                    Me.SyoriTypeField = value
                    Me.RaisePropertyChanged("SyoriType")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property aryFile() As System.Collections.Generic.List(Of String)
            Get
                Return Me.aryFileField
            End Get
            Set
                ' Same reference rule as the other lists. Swapping in a new list notifies, but
                ' editing the current one does not.
                If (Object.ReferenceEquals(Me.aryFileField, value) <> true) Then
                    Me.aryFileField = value
                    Me.RaisePropertyChanged("aryFile")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property strErrMessage() As String
            Get
                Return Me.strErrMessageField
            End Get
            Set
                If (Object.ReferenceEquals(Me.strErrMessageField, value) <> true) Then
                    Me.strErrMessageField = value
                    Me.RaisePropertyChanged("strErrMessage")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property strMessage() As String
            Get
                Return Me.strMessageField
            End Get
            Set
                If (Object.ReferenceEquals(Me.strMessageField, value) <> true) Then
                    Me.strMessageField = value
                    Me.RaisePropertyChanged("strMessage")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries an error message plus six Integer fields. Each Integer defaults to 0, so after
    ''' deserialization an omitted value and a zero look the same.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ProtectInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/H2MasterDataService"),  _
     System.SerializableAttribute()>  _
    Public Class ProtectInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrorMessageField As String
        
        ''' <summary>
        ''' No check ties UsedLicenseCount to MaxLicenseCount, and each setter accepts any Integer.
        ''' For example, Max 5 with Used 7 is stored as is, so a remaining count computed as Max
        ''' minus Used would be -2.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MaxLicenseCountField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProtectIDField As Integer
        
        ''' <summary>
        ''' A bare Integer with no range check; this class gives no meaning to particular mode
        ''' values.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProtectionModeField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UsedLicenseCountField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UserIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UserPasswordField As Integer
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrorMessage() As String
            Get
                Return Me.ErrorMessageField
            End Get
            Set
                ' Named ErrorMessage here, unlike strErrMessage in the other contracts. The
                ' serializer matches members by these exact names, so unifying them would change
                ' the wire format.
                If (Object.ReferenceEquals(Me.ErrorMessageField, value) <> true) Then
                    Me.ErrorMessageField = value
                    Me.RaisePropertyChanged("ErrorMessage")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property MaxLicenseCount() As Integer
            Get
                Return Me.MaxLicenseCountField
            End Get
            Set
                If (Me.MaxLicenseCountField.Equals(value) <> true) Then
                    Me.MaxLicenseCountField = value
                    Me.RaisePropertyChanged("MaxLicenseCount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ProtectID() As Integer
            Get
                Return Me.ProtectIDField
            End Get
            Set
                ' Same value comparison as the other Integer members: changing 0 to 7 notifies, 7
                ' to 7 does not.
                If (Me.ProtectIDField.Equals(value) <> true) Then
                    Me.ProtectIDField = value
                    Me.RaisePropertyChanged("ProtectID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ProtectionMode() As Integer
            Get
                Return Me.ProtectionModeField
            End Get
            Set
                If (Me.ProtectionModeField.Equals(value) <> true) Then
                    Me.ProtectionModeField = value
                    Me.RaisePropertyChanged("ProtectionMode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property UsedLicenseCount() As Integer
            Get
                Return Me.UsedLicenseCountField
            End Get
            Set
                If (Me.UsedLicenseCountField.Equals(value) <> true) Then
                    Me.UsedLicenseCountField = value
                    Me.RaisePropertyChanged("UsedLicenseCount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property UserID() As Integer
            Get
                Return Me.UserIDField
            End Get
            Set
                If (Me.UserIDField.Equals(value) <> true) Then
                    Me.UserIDField = value
                    Me.RaisePropertyChanged("UserID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property UserPassword() As Integer
            Get
                Return Me.UserPasswordField
            End Get
            Set
                If (Me.UserPasswordField.Equals(value) <> true) Then
                    Me.UserPasswordField = value
                    Me.RaisePropertyChanged("UserPassword")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<summary>
    '''ファイル情報
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="T_ファイル情報", [Namespace]:="http://schemas.datacontract.org/2004/07/H2MasterDataEntities", IsReference:=true),  _
     System.SerializableAttribute()>  _
    Public Class T_ファイル情報
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The class-level IsReference setting makes the serializer keep object identity. An
        ''' instance reached twice in a graph is written once and restored as one shared object.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Another data member, and its setter compares references. Replacing the tracker object
        ''' notifies; changes made inside the current one do not.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ChangeTrackerField As ObjectChangeTracker
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GyoField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IDField As Integer
        
        ''' <summary>
        ''' Unlike DownLoadFileSize, this is a non-nullable Integer, so a missing value reads as 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private サイズField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ファイル名Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private リンク元パスField As String
        
        ''' <summary>
        ''' Nullable, so a missing timestamp stays Nothing rather than becoming the Date default.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private 更新日時Field As System.Nullable(Of Date)
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ChangeTracker() As ObjectChangeTracker
            Get
                Return Me.ChangeTrackerField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ChangeTrackerField, value) <> true) Then
                    Me.ChangeTrackerField = value
                    Me.RaisePropertyChanged("ChangeTracker")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Gyo() As Integer
            Get
                Return Me.GyoField
            End Get
            Set
                If (Me.GyoField.Equals(value) <> true) Then
                    Me.GyoField = value
                    Me.RaisePropertyChanged("Gyo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ID() As Integer
            Get
                Return Me.IDField
            End Get
            Set
                If (Me.IDField.Equals(value) <> true) Then
                    Me.IDField = value
                    Me.RaisePropertyChanged("ID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property サイズ() As Integer
            Get
                Return Me.サイズField
            End Get
            Set
                If (Me.サイズField.Equals(value) <> true) Then
                    Me.サイズField = value
                    Me.RaisePropertyChanged("サイズ")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ファイル名() As String
            Get
                Return Me.ファイル名Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.ファイル名Field, value) <> true) Then
                    Me.ファイル名Field = value
                    ' The event carries the property name exactly as spelled here, so name-keyed
                    ' listeners must use the identical string.
                    Me.RaisePropertyChanged("ファイル名")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property リンク元パス() As String
            Get
                Return Me.リンク元パスField
            End Get
            Set
                If (Object.ReferenceEquals(Me.リンク元パスField, value) <> true) Then
                    Me.リンク元パスField = value
                    Me.RaisePropertyChanged("リンク元パス")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property 更新日時() As System.Nullable(Of Date)
            Get
                Return Me.更新日時Field
            End Get
            Set
                ' With 更新日時 at Nothing, assigning a date notifies. Assigning an equal date again
                ' compares equal through Nullable Equals and does not notify.
                If (Me.更新日時Field.Equals(value) <> true) Then
                    Me.更新日時Field = value
                    Me.RaisePropertyChanged("更新日時")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' With IsReference on, an instance shared by several parents is one object, so each
            ' change notifies its handlers once, whichever parent it is reached through.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
