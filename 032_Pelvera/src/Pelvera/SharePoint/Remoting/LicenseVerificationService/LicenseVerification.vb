' Data contract types for a license-verification service: an empty fault type and a request that
' carries one entitlement token string. Both types keep XML members they do not recognise in an
' ExtensionDataObject, so those members survive a deserialize-then-serialize round trip through
' the data contract serializer. Both types report property changes through a protected
' RaisePropertyChanged helper that raises INotifyPropertyChanged.PropertyChanged.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Pelvera.SharePoint.Remoting.LicenseVerificationService

    ''' <summary>
    ''' The fault type declares no data members of its own. Its contract name and namespace must
    ''' match what the service sends for a fault body to deserialize into this type.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="ServiceUnavailableFault", [Namespace]:="http://schemas.datacontract.org/2004/07/Microsoft.OfficeMarketplace.ServicePlatform.Common.Fault"),
     System.SerializableAttribute()>
    Public Class ServiceUnavailableFault
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' NonSerialized keeps the extension data out of [Serializable] formatter output. The data
        ''' contract serializer fills this field through IExtensibleDataObject instead.
        ''' </summary>
        <System.NonSerializedAttribute()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        <Global.System.ComponentModel.BrowsableAttribute(False)>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so calling this with no
            ' subscribers is harmless.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="VerifyEntitlementTokenRequest", [Namespace]:="http://schemas.datacontract.org/2004/07/Microsoft.OfficeMarketplace.ServicePlatform.VerificationAgent.Service.Contract"),
     System.SerializableAttribute()>
    Public Class VerifyEntitlementTokenRequest
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets formatter deserialization of a payload that lacks this field succeed,
        ''' leaving the token Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private EntitlementTokenField As String

        <Global.System.ComponentModel.BrowsableAttribute(False)>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property EntitlementToken() As String
            Get
                Return Me.EntitlementTokenField
            End Get
            Set(ByVal value As String)
                ' ReferenceEquals compares references, not text. Assigning an equal but separate
                ' string instance still stores it and raises the event. Assigning the same
                ' instance, or Nothing over Nothing, raises nothing.
                If (Object.ReferenceEquals(Me.EntitlementTokenField, value) <> True) Then
                    Me.EntitlementTokenField = value
                    ' The property name reported to listeners comes from a resource string rather
                    ' than a literal, so handlers must compare against that value.
                    Me.RaisePropertyChanged(SharePointDefinition.ResourceStrings.hxb)
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
