' Wraps the remote Copy SOAP web service in a client proxy, together with the data and
' event-argument types its calls exchange. Each operation (CopyIntoItemsLocal, CopyIntoItems,
' GetItem) can be called four ways: a blocking call, a Begin/End pair, or an Async overload whose
' completion handler raises a Completed event. Every path reads the same positional object array
' from the base protocol. Slot 0 holds the UInteger return value, and later slots hold the ByRef
' outputs in declaration order. Url and UseDefaultCredentials share a flag, so default credentials
' switched on for a localhost endpoint are switched off when the client moves elsewhere, unless
' the caller chose them explicitly.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace Pelvera.SharePoint.Remoting.CopyManagement
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CopySoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class Copy
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegates, one per operation. Each is created on the first Async call for its
        ''' operation and reused for every later call on this instance.
        ''' </summary>
        Private CopyIntoItemsLocalOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CopyIntoItemsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetItemOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has chosen the credential mode, or when the constructor found a
        ''' non-local URL. While it is False, the Url setter may turn default credentials off on its
        ''' own.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Takes the endpoint from application settings. Assigning through Me.Url runs the
        ''' shadowing setter, but MyBase.Url is still Nothing at this point, so the setter only
        ''' stores the value.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.Pelvera_SharePoint_Remoting_CopyManagement_Copy
            ' For a localhost endpoint, default credentials are enabled and the flag is then reset
            ' to False, because the UseDefaultCredentials setter has just marked it True. Swapping
            ' the two lines would leave the flag True and stop the Url setter from undoing this
            ' automatic choice.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting URL counts as an explicit choice, so later Url changes
                ' never touch the credential mode.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: the client was built with a localhost URL on port 8080 and nobody set
                ' credentials, then Url is changed to a URL on another host. All three tests pass,
                ' so default credentials are turned off. Writing to MyBase.UseDefaultCredentials
                ' rather than Me.UseDefaultCredentials keeps the flag False. Moving from one
                ' localhost URL to another leaves the credentials as they were.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even of the current value, marks the credential mode as explicit and so
        ''' disables the automatic switching in the Url setter.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event CopyIntoItemsLocalCompleted As CopyIntoItemsLocalCompletedEventHandler
        
        Public Event CopyIntoItemsCompleted As CopyIntoItemsCompletedEventHandler
        
        Public Event GetItemCompleted As GetItemCompletedEventHandler
        
        ''' <summary>
        ''' Blocking call that sends SourceUrl and DestinationUrls. The response array holds the
        ''' UInteger return value at index 0 and the CopyResult array at index 1, which is copied
        ''' into the ByRef Results argument.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CopyIntoItemsLocal", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CopyIntoItemsLocal(ByVal SourceUrl As String, ByVal DestinationUrls() As String, ByRef Results() As CopyResult) As UInteger
            Dim invokeResults() As Object = Me.Invoke("CopyIntoItemsLocal", New Object() {SourceUrl, DestinationUrls})
            Results = CType(invokeResults(1),CopyResult())
            Return CType(invokeResults(0),UInteger)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking. The callback and asyncState go to the base
        ''' BeginInvoke, and EndCopyIntoItemsLocal must be called with the returned IAsyncResult to
        ''' obtain the outputs.
        ''' </summary>
        Public Function BeginCopyIntoItemsLocal(ByVal SourceUrl As String, ByVal DestinationUrls() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CopyIntoItemsLocal", New Object() {SourceUrl, DestinationUrls}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Unpacks the completed response with the same layout as the blocking call: index 1 goes
        ''' into Results and index 0 is returned.
        ''' </summary>
        Public Function EndCopyIntoItemsLocal(ByVal asyncResult As System.IAsyncResult, ByRef Results() As CopyResult) As UInteger
            Dim invokeResults() As Object = Me.EndInvoke(asyncResult)
            Results = CType(invokeResults(1),CopyResult())
            Return CType(invokeResults(0),UInteger)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as the user state.
        ''' </summary>
        Public Overloads Sub CopyIntoItemsLocalAsync(ByVal SourceUrl As String, ByVal DestinationUrls() As String)
            Me.CopyIntoItemsLocalAsync(SourceUrl, DestinationUrls, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form. The completion delegate is created lazily on first use, and the base
        ''' InvokeAsync calls it with an InvokeCompletedEventArgs when the request finishes, fails
        ''' or is cancelled.
        ''' </summary>
        Public Overloads Sub CopyIntoItemsLocalAsync(ByVal SourceUrl As String, ByVal DestinationUrls() As String, ByVal userState As Object)
            If (Me.CopyIntoItemsLocalOperationCompleted Is Nothing) Then
                Me.CopyIntoItemsLocalOperationCompleted = AddressOf Me.OnCopyIntoItemsLocalOperationCompleted
            End If
            Me.InvokeAsync("CopyIntoItemsLocal", New Object() {SourceUrl, DestinationUrls}, Me.CopyIntoItemsLocalOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' CopyIntoItemsLocalCompletedEvent is the hidden backing field VB creates for the event,
        ''' and it is Nothing when no handler is attached, so the arguments are built only for
        ''' subscribers. The raw results array is passed on unread, so a failure surfaces only when
        ''' the handler reads Result or Results.
        ''' </summary>
        Private Sub OnCopyIntoItemsLocalOperationCompleted(ByVal arg As Object)
            If (Not (Me.CopyIntoItemsLocalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CopyIntoItemsLocalCompleted(Me, New CopyIntoItemsLocalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Works like CopyIntoItemsLocal but also sends the Fields array and the file bytes, with
        ''' Stream serialized as a base64Binary element. The outputs use the same layout: the return
        ''' value at 0 and the CopyResult array at 1.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CopyIntoItems", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CopyIntoItems(ByVal SourceUrl As String, ByVal DestinationUrls() As String, ByVal Fields() As FieldInformation, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Stream() As Byte, ByRef Results() As CopyResult) As UInteger
            Dim invokeResults() As Object = Me.Invoke("CopyIntoItems", New Object() {SourceUrl, DestinationUrls, Fields, Stream})
            Results = CType(invokeResults(1),CopyResult())
            Return CType(invokeResults(0),UInteger)
        End Function
        
        ''' <summary>
        ''' The parameter order must match the blocking form, because the base protocol maps the
        ''' object array to the method's parameters by position: SourceUrl, DestinationUrls, Fields,
        ''' Stream.
        ''' </summary>
        Public Function BeginCopyIntoItems(ByVal SourceUrl As String, ByVal DestinationUrls() As String, ByVal Fields() As FieldInformation, ByVal Stream() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CopyIntoItems", New Object() {SourceUrl, DestinationUrls, Fields, Stream}, callback, asyncState)
        End Function
        
        Public Function EndCopyIntoItems(ByVal asyncResult As System.IAsyncResult, ByRef Results() As CopyResult) As UInteger
            Dim invokeResults() As Object = Me.EndInvoke(asyncResult)
            Results = CType(invokeResults(1),CopyResult())
            Return CType(invokeResults(0),UInteger)
        End Function
        
        Public Overloads Sub CopyIntoItemsAsync(ByVal SourceUrl As String, ByVal DestinationUrls() As String, ByVal Fields() As FieldInformation, ByVal Stream() As Byte)
            Me.CopyIntoItemsAsync(SourceUrl, DestinationUrls, Fields, Stream, Nothing)
        End Sub
        
        ''' <summary>
        ''' One lazily created delegate serves every CopyIntoItems call on this instance. The
        ''' userState is returned in the event arguments so a handler can tell overlapping calls
        ''' apart.
        ''' </summary>
        Public Overloads Sub CopyIntoItemsAsync(ByVal SourceUrl As String, ByVal DestinationUrls() As String, ByVal Fields() As FieldInformation, ByVal Stream() As Byte, ByVal userState As Object)
            If (Me.CopyIntoItemsOperationCompleted Is Nothing) Then
                Me.CopyIntoItemsOperationCompleted = AddressOf Me.OnCopyIntoItemsOperationCompleted
            End If
            Me.InvokeAsync("CopyIntoItems", New Object() {SourceUrl, DestinationUrls, Fields, Stream}, Me.CopyIntoItemsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the base completion data in CopyIntoItemsCompletedEventArgs only when a handler is
        ''' attached. A failed call still raises the event, with Error set.
        ''' </summary>
        Private Sub OnCopyIntoItemsOperationCompleted(ByVal arg As Object)
            If (Not (Me.CopyIntoItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CopyIntoItemsCompleted(Me, New CopyIntoItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends only the item URL. The response has three slots: the UInteger return value at 0,
        ''' the FieldInformation array at 1 and the file bytes at 2, which fill the ByRef Fields and
        ''' Stream arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetItem(ByVal Url As String, ByRef Fields() As FieldInformation, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef Stream() As Byte) As UInteger
            Dim results() As Object = Me.Invoke("GetItem", New Object() {Url})
            Fields = CType(results(1),FieldInformation())
            Stream = CType(results(2),Byte())
            Return CType(results(0),UInteger)
        End Function
        
        Public Function BeginGetItem(ByVal Url As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetItem", New Object() {Url}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Reads the three-slot response in the same order as GetItem.
        ''' </summary>
        Public Function EndGetItem(ByVal asyncResult As System.IAsyncResult, ByRef Fields() As FieldInformation, ByRef Stream() As Byte) As UInteger
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Fields = CType(results(1),FieldInformation())
            Stream = CType(results(2),Byte())
            Return CType(results(0),UInteger)
        End Function
        
        Public Overloads Sub GetItemAsync(ByVal Url As String)
            Me.GetItemAsync(Url, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the completion delegate once per instance, then queues the request with the
        ''' caller's userState.
        ''' </summary>
        Public Overloads Sub GetItemAsync(ByVal Url As String, ByVal userState As Object)
            If (Me.GetItemOperationCompleted Is Nothing) Then
                Me.GetItemOperationCompleted = AddressOf Me.OnGetItemOperationCompleted
            End If
            Me.InvokeAsync("GetItem", New Object() {Url}, Me.GetItemOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetItemCompleted only when something is subscribed. The event arguments expose
        ''' slots 0, 1 and 2 as Result, Fields and Stream.
        ''' </summary>
        Private Sub OnGetItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetItemCompleted(Me, New GetItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base protocol to cancel the pending Async call that was started with the
        ''' same userState.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats a URL as local when its host is localhost, compared without regard to case, and
        ''' its port is 1024 or higher. A localhost URL on port 8080 gives True. A localhost URL
        ''' with no port takes the scheme default, such as 80, and gives False. A remote host gives
        ''' False on any port. Nothing gives False, and a relative or malformed string makes the Uri
        ''' constructor throw.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' One entry of the Results array returned by the copy operations. Each property maps to an XML
    ''' attribute in the service namespace rather than to a child element.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class CopyResult
        
        Private errorCodeField As CopyErrorCode
        
        Private errorMessageField As String
        
        Private destinationUrlField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ErrorCode() As CopyErrorCode
            Get
                Return Me.errorCodeField
            End Get
            Set
                Me.errorCodeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ErrorMessage() As String
            Get
                Return Me.errorMessageField
            End Get
            Set
                Me.errorMessageField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property DestinationUrl() As String
            Get
                Return Me.destinationUrlField
            End Get
            Set
                Me.destinationUrlField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Describes one field of an item, sent with CopyIntoItems and returned by GetItem. All five
    ''' properties are written as XML attributes.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class FieldInformation
        
        Private typeField As FieldType
        
        Private displayNameField As String
        
        Private internalNameField As String
        
        Private idField As System.Guid
        
        Private valueField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Type() As FieldType
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property DisplayName() As String
            Get
                Return Me.displayNameField
            End Get
            Set
                Me.displayNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property InternalName() As String
            Get
                Return Me.internalNameField
            End Get
            Set
                Me.internalNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Id() As System.Guid
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the outcome of CopyIntoItemsLocalAsync to event handlers. The constructor is Friend,
    ''' so only code in this assembly creates it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CopyIntoItemsLocalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private invokeResults() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.invokeResults = results
        End Sub
        
        ''' <summary>
        ''' RaiseExceptionIfNecessary throws when the call failed or was cancelled, so such a call
        ''' throws here before the array is indexed. On success, slot 0 is the UInteger return
        ''' value.
        ''' </summary>
        Public ReadOnly Property Result() As UInteger
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.invokeResults(0),UInteger)
            End Get
        End Property
        
        ''' <summary>
        ''' Slot 1 holds the CopyResult array, the same value the blocking call returns through its
        ''' ByRef argument.
        ''' </summary>
        Public ReadOnly Property Results() As CopyResult()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.invokeResults(1),CopyResult())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for CopyIntoItemsAsync, with the same two-slot layout as the CopyIntoItemsLocal
    ''' version.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CopyIntoItemsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private invokeResults() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.invokeResults = results
        End Sub
        
        Public ReadOnly Property Result() As UInteger
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.invokeResults(0),UInteger)
            End Get
        End Property
        
        ''' <summary>
        ''' Checks for an error or cancellation before casting slot 1 to the CopyResult array.
        ''' </summary>
        Public ReadOnly Property Results() As CopyResult()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.invokeResults(1),CopyResult())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for GetItemAsync. Its three properties read slots 0, 1 and 2 of the response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UInteger
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),UInteger)
            End Get
        End Property
        
        ''' <summary>
        ''' Each accessor repeats the error and cancellation check, so reading any one property of a
        ''' failed call throws.
        ''' </summary>
        Public ReadOnly Property Fields() As FieldInformation()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),FieldInformation())
            End Get
        End Property
        
        ''' <summary>
        ''' The file bytes from slot 2, decoded by the serializer from the base64Binary response
        ''' element.
        ''' </summary>
        Public ReadOnly Property Stream() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),Byte())
            End Get
        End Property
    End Class
    
End Namespace
