Option Strict On
Option Explicit On

Namespace DORVEVIA.Maintenance.H2Cloud_ServiceReference

    ' Data contracts that IService1 and the other contracts name but no generated file held.
    ' Written from their use: the WCF template's CompositeType, the licence tables T000/T010/T020
    ' (H2_ProtectFile.Set_Structure, NorsaVik_GI.Set_Structure) and the self-tracking entities'
    ' ObjectChangeTracker (T_ファイル情報.ChangeTracker).

    <System.Runtime.Serialization.DataContractAttribute(Name:="CompositeType", [Namespace]:="http://schemas.datacontract.org/2004/07/H2MasterDataService"),
     System.SerializableAttribute()>
    Public Class CompositeType
        ''' <summary>
        ''' With no Name given the element is named after the property, and the DataContract name
        ''' and namespace above must match the service's exactly or the members are left unset.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property BoolValue As Boolean
        ''' <summary>
        ''' A missing element leaves it Nothing, while BoolValue stays False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property StringValue As String
    End Class

    ''' <summary>
    ''' IsReference makes the serializer write each instance once and refer to it by id afterwards,
    ''' so one object reached twice in a graph stays one object after deserialization.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="T_項目別ファイル構成情報", [Namespace]:="http://schemas.datacontract.org/2004/07/H2MasterDataEntities", IsReference:=True),
     System.SerializableAttribute()>
    Public Class T_項目別ファイル構成情報
        Implements System.Runtime.Serialization.IExtensibleDataObject
        ''' <summary>
        ''' NonSerialized keeps the unknown members out of the Serializable (binary) path; the
        ''' DataContractSerializer fills and writes them through the interface property below.
        ''' </summary>
        <System.NonSerializedAttribute()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        ''' <summary>
        ''' Members the service sends that this class does not declare are kept here and written
        ''' back when the object is sent again; T000, T010 and T020 do not implement the interface
        ''' and drop such members.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property ChangeTracker As ObjectChangeTracker
    End Class

    ''' <summary>利用者 (T000): プロテクタID L000, ユーザーコード L001, 名称 A000, 県 N000, I000/I001.</summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="T000", [Namespace]:="http://schemas.datacontract.org/2004/07/H2MasterDataEntities", IsReference:=True),
     System.SerializableAttribute()>
    Public Class T000
        ''' <summary>
        ''' No Order is set, so the serializer writes and expects the members in alphabetical order
        ''' of their names; renaming a property changes both its element name and its position.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property L000 As Integer
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property L001 As Integer
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property A000 As String
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property N000 As Integer
        ''' <summary>
        ''' Value types keep their default 0 when the element is missing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property I000 As Short
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property I001 As Short
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property ChangeTracker As ObjectChangeTracker
    End Class

    ''' <summary>歩掛年度の権限 (T010): L000 プロテクタID, L010 年, L011 月 (3.4 あり), A010 工種.</summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="T010", [Namespace]:="http://schemas.datacontract.org/2004/07/H2MasterDataEntities", IsReference:=True),
     System.SerializableAttribute()>
    Public Class T010
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property L000 As Integer
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property L010 As Integer
        ''' <summary>
        ''' Single here while T020.L011 is Integer; each must match the type the service declares,
        ''' or reading a value that does not fit the type fails.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property L011 As Single
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property A010 As String
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property ChangeTracker As ObjectChangeTracker
    End Class

    ''' <summary>基礎単価の権限 (T020): L000 プロテクタID, L010 年, L011 月, L012 区分, L013 県, L014 地区.</summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="T020", [Namespace]:="http://schemas.datacontract.org/2004/07/H2MasterDataEntities", IsReference:=True),
     System.SerializableAttribute()>
    Public Class T020
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property L000 As Integer
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property L010 As Integer
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property L011 As Integer
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property L012 As Integer
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property L013 As Integer
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property L014 As Integer
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property ChangeTracker As ObjectChangeTracker
    End Class

    ''' <summary>Change tracking of a self-tracking entity: its ObjectState.</summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="ObjectChangeTracker", [Namespace]:="http://schemas.datacontract.org/2004/07/H2MasterDataEntities", IsReference:=True),
     System.SerializableAttribute()>
    Public Class ObjectChangeTracker
        ''' <summary>
        ''' The initializer runs only for objects built in code; the DataContractSerializer creates
        ''' instances without running constructors or initializers, so a received tracker with no
        ''' State element holds the enum's zero value rather than Added.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property State As ObjectState = ObjectState.Added
    End Class
End Namespace
