' Client side of a WCF license entitlement verification service: a data contract for the fault
' detail the service sends on internal errors, and a proxy that hands each call to the channel
' supplied by ClientBase. Callers build a VerificationServiceClient from configuration or an
' explicit binding and address, then call VerifyEntitlementToken with a request object or
' VerifyEntitlementTokenRest with a raw token string. Both calls return a
' VerifyEntitlementTokenResponse. The fault class keeps unrecognised XML members in ExtensionData
' so they survive a round trip, and raises PropertyChanged when Message changes.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization
Imports System.ServiceModel


Namespace Pelvera.SharePoint.Remoting.LicenseVerificationService
    
    ''' <summary>
    ''' The serializer matches the incoming fault XML against this contract name and namespace, so
    ''' changing either stops the fault detail from being read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ServiceInternalErrorFault", [Namespace]:="http://schemas.datacontract.org/2004/07/Microsoft.OfficeMarketplace.ServicePlatform.Common.Fault"),  _
     System.SerializableAttribute()>  _
    Public Class ServiceInternalErrorFault
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Extension data is excluded from SerializableAttribute-based serialization and only
        ''' carried through the data contract serializer.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Lets serialized payloads that lack a message still deserialize under the formatters that
        ''' honour SerializableAttribute.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MessageField As String
        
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
        Public Property Message() As String
            Get
                Return Me.MessageField
            End Get
            Set
                ' The check compares references, not text: a distinct string with equal content
                ' still raises the event, while assigning the current instance, or Nothing when it
                ' is already Nothing, does not.
                If (Object.ReferenceEquals(Me.MessageField, value) <> true) Then
                    Me.MessageField = value
                    Me.RaisePropertyChanged("Message")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' With no subscribers this does nothing, since RaiseEvent skips a null delegate.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class VerificationServiceClient
        Inherits System.ServiceModel.ClientBase(Of Pelvera.SharePoint.Remoting.LicenseVerificationService.IVerificationService)
        Implements Pelvera.SharePoint.Remoting.LicenseVerificationService.IVerificationService
        
        ''' <summary>
        ''' Takes the endpoint for IVerificationService from the application configuration.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The given address replaces the address stored in the named endpoint configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Function VerifyEntitlementToken(ByVal request As Pelvera.SharePoint.Remoting.LicenseVerificationService.VerifyEntitlementTokenRequest) As Pelvera.SharePoint.Remoting.LicenseVerificationService.VerifyEntitlementTokenResponse Implements Pelvera.SharePoint.Remoting.LicenseVerificationService.IVerificationService.VerifyEntitlementToken
            ' The call is synchronous; communication failures and service faults reach the caller
            ' as exceptions.
            Return MyBase.Channel.VerifyEntitlementToken(request)
        End Function
        
        Public Function VerifyEntitlementTokenRest(ByVal token As String) As Pelvera.SharePoint.Remoting.LicenseVerificationService.VerifyEntitlementTokenResponse Implements Pelvera.SharePoint.Remoting.LicenseVerificationService.IVerificationService.VerifyEntitlementTokenRest
            ' The token string is sent exactly as given, with no checks.
            Return MyBase.Channel.VerifyEntitlementTokenRest(token)
        End Function
    End Class
End Namespace
