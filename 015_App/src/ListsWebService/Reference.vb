' Wraps the SharePoint Lists SOAP service as a client class, with one blocking method per remote
' operation that calls Invoke and converts the first result slot to the declared return type. Each
' operation also has two async overloads that call InvokeAsync and report back through a
' per-operation event. The async path for each operation shares three pieces: a lazily filled
' SendOrPostCallback field, the private completion handler that field points to, and the public
' event that handler raises with an args object carrying results, error, cancellation flag and
' userState. The constructor reads the endpoint from application settings. The shadowed Url and
' UseDefaultCredentials properties, together with a private flag, keep the process's default
' credentials switched on only while the endpoint counts as local and the caller has not set
' credentials themselves.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports App.Strings

Namespace ListsWebService

    ''' <summary>
    ''' Client proxy bound to the ListsSoap binding in the service namespace named here; every
    ''' request and response element below is qualified with that same namespace.
    ''' DebuggerStepThrough makes the debugger step over these members rather than into them, and
    ''' DesignerCategory("code") keeps the component designer from treating the class as a design
    ''' surface.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ListsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class ListsSoapClient
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Cached completion delegate for the GetList async path. It stays Nothing until the first
        ''' GetListAsync call points it at OnGetListOperationCompleted, and it is then reused for
        ''' every later call on this instance, because it is only assigned while Nothing and never
        ''' cleared.
        ''' </summary>
        Private GetListOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Same lazy-delegate pattern as the field above, here for GetListAndViewAsync; nothing
        ''' else in the class reads or writes it.
        ''' </summary>
        Private GetListAndViewOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion delegate for DeleteListAsync, filled on first use; its handler raises an
        ''' event with no results because the operation returns nothing.
        ''' </summary>
        Private DeleteListOperationCompleted As System.Threading.SendOrPostCallback

        Private AddListOperationCompleted As System.Threading.SendOrPostCallback

        Private AddListFromFeatureOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateListOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion delegate for the parameterless GetListCollection operation, filled the first
        ''' time GetListCollectionAsync runs.
        ''' </summary>
        Private GetListCollectionOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion delegate for GetListItemsAsync; like each of these fields it belongs to one
        ''' instance, so two client objects each build their own.
        ''' </summary>
        Private GetListItemsOperationCompleted As System.Threading.SendOrPostCallback

        Private GetListItemChangesOperationCompleted As System.Threading.SendOrPostCallback

        Private GetListItemChangesWithKnowledgeOperationCompleted As System.Threading.SendOrPostCallback

        Private GetListItemChangesSinceTokenOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion delegate for UpdateListItemsAsync, assigned once and reused by later calls.
        ''' </summary>
        Private UpdateListItemsOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateListItemsWithKnowledgeOperationCompleted As System.Threading.SendOrPostCallback

        Private AddDiscussionBoardItemOperationCompleted As System.Threading.SendOrPostCallback

        Private AddWikiPageOperationCompleted As System.Threading.SendOrPostCallback

        Private GetVersionCollectionOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion delegate for AddAttachmentAsync, assigned on first use.
        ''' </summary>
        Private AddAttachmentOperationCompleted As System.Threading.SendOrPostCallback

        Private GetAttachmentCollectionOperationCompleted As System.Threading.SendOrPostCallback

        Private DeleteAttachmentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion delegate for CheckOutFileAsync; the handler it points to wraps a Boolean
        ''' reply in AsyncEventArgs05.
        ''' </summary>
        Private CheckOutFileOperationCompleted As System.Threading.SendOrPostCallback

        Private UndoCheckOutOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckInFileOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion delegate for GetListContentTypesAsync, assigned lazily.
        ''' </summary>
        Private GetListContentTypesOperationCompleted As System.Threading.SendOrPostCallback

        Private GetListContentTypesAndPropertiesOperationCompleted As System.Threading.SendOrPostCallback

        Private GetListContentTypeOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateContentTypeOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateContentTypeOperationCompleted As System.Threading.SendOrPostCallback

        Private DeleteContentTypeOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateContentTypeXmlDocumentOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateContentTypesXmlDocumentOperationCompleted As System.Threading.SendOrPostCallback

        Private DeleteContentTypeXmlDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion delegate for ApplyContentTypeToListAsync, the last of the per-operation
        ''' callback fields.
        ''' </summary>
        Private ApplyContentTypeToListOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' True once the credential setting is treated as the caller's: the constructor sets it for
        ''' a non-local endpoint, and every write through the shadowed UseDefaultCredentials setter
        ''' sets it. Only the constructor's local-endpoint branch leaves it False, and while it is
        ''' False the Url setter may turn default credentials off when the endpoint moves from local
        ''' to non-local.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' Builds the client from the application setting, then derives the credential state from
        ''' that endpoint. Assigning through Me.Url runs the shadowed setter, which tests the old
        ''' MyBase.Url first; IsLocalFileSystemWebService returns False for Nothing or String.Empty,
        ''' so that first assignment does not touch credentials while the base property is still
        ''' unset.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The endpoint comes from the application settings entry read through
            ' My.MySettings.Default. If that string is not an absolute URI, New Uri inside
            ' IsLocalFileSystemWebService throws UriFormatException on the next check, and
            ' construction fails.
            Me.Url = My.MySettings.Default.Pelvera_SPListX_UIManagement_Lists_Lists
            ' Local endpoint by the rule in IsLocalFileSystemWebService: switch the base class's
            ' default credentials on.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must follow the previous assignment. The shadowed UseDefaultCredentials setter
                ' has just set the flag to True, so it is reset here to record that the
                ' credentials were chosen automatically. With the two statements swapped the flag
                ' would end up True, and the Url setter would never clear these credentials when
                ' the endpoint later moves to a remote host.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Non-local endpoint: mark the credential setting as the caller's, so later Url
                ' changes leave UseDefaultCredentials at whatever the base class holds.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Shadows rather than overrides, so this logic runs only when the instance is used through
        ''' a ListsSoapClient reference. Code holding it as SoapHttpClientProtocol sets the base Url
        ''' directly and skips the credential handling.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads straight from the base class; there is no separate copy of the URL in this
                ' class.
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are cleared only when all three tests hold: the current
                ' endpoint is local, the caller never set credentials, and the new endpoint is not
                ' local. Example: built against a local endpoint (credentials True, flag False),
                ' then pointed at a remote host, so the test passes and credentials become False.
                ' Pointed at another local endpoint instead, they stay True. AndAlso
                ' short-circuits, so value is only parsed when the first two tests pass.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays False. Setting
                    ' Me.UseDefaultCredentials would mark the choice as explicit. Moving back to a
                    ' local URL later does not switch credentials on again, because this setter
                    ' only ever clears them.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned after the test because the test reads the old MyBase.Url; moving this
                ' line up would compare the new URL against itself.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Shadowed like Url, so a write through a base-class reference bypasses the flag update
        ''' below.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reads through to the base class; the flag plays no part in the getter.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Any write here, True or False, counts as the caller's decision.
                MyBase.UseDefaultCredentials = value
                ' After construction nothing sets this back to False, so one explicit write
                ' permanently stops the Url setter from changing credentials on this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Raised by OnGetListOperationCompleted when a GetListAsync call finishes. Handlers must
        ''' be attached before the call completes, since the handler checks for subscribers only at
        ''' completion time and drops the outcome when there are none.
        ''' </summary>
        Public Event GetListCompleted As AsyncHandler30

        ''' <summary>
        ''' Completion event for GetListAndViewAsync, carrying an AsyncEventArgs02 built from the
        ''' raw results array.
        ''' </summary>
        Public Event GetListAndViewCompleted As AsyncHandler02

        ''' <summary>
        ''' DeleteList returns no value, so its event carries the plain AsyncCompletedEventArgs with
        ''' no results; DeleteAttachmentCompleted follows the same shape.
        ''' </summary>
        Public Event DeleteListCompleted As AsyncHandler17

        ''' <summary>
        ''' Completion event for AddListAsync; its handler type pairs with
        ''' AddListCompletedEventArgs.
        ''' </summary>
        Public Event AddListCompleted As AsyncHandler09

        Public Event AddListFromFeatureCompleted As AsyncHandler28

        Public Event UpdateListCompleted As AsyncHandler25

        ''' <summary>
        ''' Completion event for the parameterless GetListCollectionAsync call.
        ''' </summary>
        Public Event GetListCollectionCompleted As AsyncHandler10

        ''' <summary>
        ''' Completion event for GetListItemsAsync; one event serves every outstanding GetListItems
        ''' request on this instance, so handlers tell calls apart by UserState.
        ''' </summary>
        Public Event GetListItemsCompleted As AsyncHandler15

        Public Event GetListItemChangesCompleted As AsyncHandler12

        Public Event GetListItemChangesWithKnowledgeCompleted As AsyncHandler04

        Public Event GetListItemChangesSinceTokenCompleted As AsyncHandler03

        Public Event UpdateListItemsCompleted As AsyncHandler08

        Public Event UpdateListItemsWithKnowledgeCompleted As AsyncHandler27

        Public Event AddDiscussionBoardItemCompleted As AsyncHandler16

        Public Event AddWikiPageCompleted As AsyncHandler26

        Public Event GetVersionCollectionCompleted As AsyncHandler18

        Public Event AddAttachmentCompleted As AsyncHandler29

        Public Event GetAttachmentCollectionCompleted As AsyncHandler23

        Public Event DeleteAttachmentCompleted As AsyncHandler19

        ''' <summary>
        ''' Completion event for CheckOutFileAsync, whose reply is a Boolean rather than XML.
        ''' </summary>
        Public Event CheckOutFileCompleted As AsyncHandler05

        Public Event UndoCheckOutCompleted As AsyncHandler31

        Public Event CheckInFileCompleted As AsyncHandler14

        Public Event GetListContentTypesCompleted As AsyncHandler11

        Public Event GetListContentTypesAndPropertiesCompleted As AsyncHandler07

        Public Event GetListContentTypeCompleted As AsyncHandler20

        Public Event CreateContentTypeCompleted As AsyncHandler06

        Public Event UpdateContentTypeCompleted As AsyncHandler01

        Public Event DeleteContentTypeCompleted As AsyncHandler13

        Public Event UpdateContentTypeXmlDocumentCompleted As AsyncHandler24

        Public Event UpdateContentTypesXmlDocumentCompleted As AsyncHandler32

        Public Event DeleteContentTypeXmlDocumentCompleted As AsyncHandler21

        ''' <summary>
        ''' Completion event for ApplyContentTypeToListAsync, the last operation wired this way.
        ''' </summary>
        Public Event ApplyContentTypeToListCompleted As AsyncHandler22

        ''' <summary>
        ''' Blocking call. Invoke serializes listName into a wrapped, literal request element in the
        ''' service namespace and sends the attribute's first argument as the SOAPAction header. It
        ''' then returns the deserialized response values, with the return value at index 0. A SOAP
        ''' fault from the service surfaces as a SoapException thrown out of Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetList(ByVal listName As String) As System.Xml.XmlNode
            ' The StringTable accessor supplies the method name that Invoke resolves against this
            ' class's attributed methods. GetListAsync uses the same accessor, which keeps both
            ' paths on one operation.
            Dim results() As Object = Me.Invoke(StringTable.DecodeString01(), New Object() {listName})
            ' CType passes a Nothing result through as Nothing and throws InvalidCastException
            ' only if the slot holds something other than an XmlNode.
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Convenience overload that forwards with Nothing as userState, so the completed event
        ''' carries no caller token.
        ''' </summary>
        Public Overloads Sub GetListAsync(ByVal listName As String)
            Me.GetListAsync(listName, Nothing)
        End Sub

        ''' <summary>
        ''' Creates the completion delegate on first use, then starts the request through
        ''' InvokeAsync, which returns at once. The base class creates an AsyncOperation for the
        ''' call, so on a thread with a synchronization context, such as a UI thread, the completion
        ''' handler runs back on that thread.
        ''' </summary>
        Public Overloads Sub GetListAsync(ByVal listName As String, ByVal userState As Object)
            If (Me.GetListOperationCompleted Is Nothing) Then
                Me.GetListOperationCompleted = AddressOf Me.OnGetListOperationCompleted
            End If
            ' userState identifies this call to CancelAsync and comes back unchanged in the event
            ' args.
            Me.InvokeAsync(StringTable.DecodeString01(), New Object() {listName}, Me.GetListOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback for GetListAsync. The base class passes an InvokeCompletedEventArgs
        ''' as arg, so the cast inside cannot fail for callbacks it delivers.
        ''' </summary>
        Private Sub OnGetListOperationCompleted(ByVal arg As Object)
            ' GetListCompletedEvent is the backing delegate Visual Basic declares for the
            ' GetListCompleted event. Testing it skips the cast and the allocation when no handler
            ' is attached; RaiseEvent would do nothing in that case anyway.
            If (Not (Me.GetListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results array goes to AsyncEventArgs30 unconverted; unlike the blocking
                ' GetList, no cast happens here.
                RaiseEvent GetListCompleted(Me, New AsyncEventArgs30(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same round trip as GetList with two arguments. Invoke maps array slots to parameters by
        ''' position, so the array order listName, viewName must match the parameter list.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListAndView", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListAndView(ByVal listName As String, ByVal viewName As String) As System.Xml.XmlNode
            ' Request element names come from the parameter names of this method, so renaming
            ' listName or viewName would change what the service receives.
            Dim results() As Object = Me.Invoke(StringTable.DecodeString02(), New Object() {listName, viewName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with a Nothing userState to the overload that does the work.
        ''' </summary>
        Public Overloads Sub GetListAndViewAsync(ByVal listName As String, ByVal viewName As String)
            Me.GetListAndViewAsync(listName, viewName, Nothing)
        End Sub

        ''' <summary>
        ''' Binds OnGetListAndViewOperationCompleted only while the field is Nothing, so the
        ''' delegate is built at most once per instance, however many calls follow.
        ''' </summary>
        Public Overloads Sub GetListAndViewAsync(ByVal listName As String, ByVal viewName As String, ByVal userState As Object)
            If (Me.GetListAndViewOperationCompleted Is Nothing) Then
                Me.GetListAndViewOperationCompleted = AddressOf Me.OnGetListAndViewOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeString02(), New Object() {listName, viewName}, Me.GetListAndViewOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs when a GetListAndViewAsync request ends, whether it succeeded, failed or was
        ''' cancelled; all three outcomes travel in the same args object.
        ''' </summary>
        Private Sub OnGetListAndViewOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListAndViewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState come straight from the base class's args; the
                ' results array is passed along even when Error is set.
                RaiseEvent GetListAndViewCompleted(Me, New AsyncEventArgs02(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Declared as a Sub because the response carries no value, so the array Invoke returns is
        ''' discarded. A failure on the service side still reaches the caller as an exception from
        ''' Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteList(ByVal listName As String)
            ' The return value of Invoke is ignored here, unlike every Function in this class.
            Me.Invoke(StringTable.DecodeString03(), New Object() {listName})
        End Sub

        ''' <summary>
        ''' Forwards to the userState overload with Nothing.
        ''' </summary>
        Public Overloads Sub DeleteListAsync(ByVal listName As String)
            Me.DeleteListAsync(listName, Nothing)
        End Sub

        ''' <summary>
        ''' Same accessor as the blocking DeleteList, so both paths target the same operation.
        ''' </summary>
        Public Overloads Sub DeleteListAsync(ByVal listName As String, ByVal userState As Object)
            If (Me.DeleteListOperationCompleted Is Nothing) Then
                Me.DeleteListOperationCompleted = AddressOf Me.OnDeleteListOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeString03(), New Object() {listName}, Me.DeleteListOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback for DeleteListAsync; with no return value there is nothing to pass
        ''' on but the outcome.
        ''' </summary>
        Private Sub OnDeleteListOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only Error, Cancelled and UserState reach subscribers; invokeArgs.Results is not
                ' read for this operation.
                RaiseEvent DeleteListCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Adds a list with a name, description and Integer templateID and returns the service's
        ''' XmlNode reply. The Integer is written as an XML integer element while the other two go
        ''' as text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddList(ByVal listName As String, ByVal description As String, ByVal templateID As Integer) As System.Xml.XmlNode
            ' The Integer is boxed into the Object array; order listName, description, templateID
            ' follows the parameter list.
            Dim results() As Object = Me.Invoke(StringTable.DecodeString04(), New Object() {listName, description, templateID})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Three-argument convenience form, forwarding Nothing as userState.
        ''' </summary>
        Public Overloads Sub AddListAsync(ByVal listName As String, ByVal description As String, ByVal templateID As Integer)
            Me.AddListAsync(listName, description, templateID, Nothing)
        End Sub

        ''' <summary>
        ''' Passing distinct userState values lets one handler tell apart several AddList requests
        ''' started on the same instance, since all of them raise the same event.
        ''' </summary>
        Public Overloads Sub AddListAsync(ByVal listName As String, ByVal description As String, ByVal templateID As Integer, ByVal userState As Object)
            If (Me.AddListOperationCompleted Is Nothing) Then
                Me.AddListOperationCompleted = AddressOf Me.OnAddListOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeString04(), New Object() {listName, description, templateID}, Me.AddListOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Uses AddListCompletedEventArgs rather than a numbered args type. Like the others it
        ''' receives the raw results array, error, cancellation flag and userState.
        ''' </summary>
        Private Sub OnAddListOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddListCompleted(Me, New AddListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Like AddList with an extra featureID. The Guid is serialized by XmlSerializer in its
        ''' standard string form. The four arguments go in declared order: name, description,
        ''' featureID, templateID.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddListFromFeature", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddListFromFeature(ByVal listName As String, ByVal description As String, ByVal featureID As System.Guid, ByVal templateID As Integer) As System.Xml.XmlNode
            ' Array order here must stay in step with the AddListFromFeatureAsync call below,
            ' which builds the same four-slot array.
            Dim results() As Object = Me.Invoke(StringTable.DecodeString05(), New Object() {listName, description, featureID, templateID})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards to the five-argument overload with a Nothing userState.
        ''' </summary>
        Public Overloads Sub AddListFromFeatureAsync(ByVal listName As String, ByVal description As String, ByVal featureID As System.Guid, ByVal templateID As Integer)
            Me.AddListFromFeatureAsync(listName, description, featureID, templateID, Nothing)
        End Sub

        ''' <summary>
        ''' Lazily binds OnAddListFromFeatureOperationCompleted, then starts the request without
        ''' blocking.
        ''' </summary>
        Public Overloads Sub AddListFromFeatureAsync(ByVal listName As String, ByVal description As String, ByVal featureID As System.Guid, ByVal templateID As Integer, ByVal userState As Object)
            If (Me.AddListFromFeatureOperationCompleted Is Nothing) Then
                Me.AddListFromFeatureOperationCompleted = AddressOf Me.OnAddListFromFeatureOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeString05(), New Object() {listName, description, featureID, templateID}, Me.AddListFromFeatureOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Builds AddListFromFeatureCompletedEventArgs only when a handler is attached.
        ''' </summary>
        Private Sub OnAddListFromFeatureOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddListFromFeatureCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddListFromFeatureCompleted(Me, New AddListFromFeatureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' listProperties, newFields, updateFields and deleteFields are XmlNode fragments written
        ''' into the request as literal XML, not as escaped strings. listVersion is sent as plain
        ''' text. The reply is returned as an XmlNode.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateList(ByVal listName As String, ByVal listProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal listVersion As String) As System.Xml.XmlNode
            ' Six slots in parameter order; UpdateListAsync below uses the same accessor and the
            ' same slot order.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt47646Len20(), New Object() {listName, listProperties, newFields, updateFields, deleteFields, listVersion})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Six-argument form forwarding Nothing as userState.
        ''' </summary>
        Public Overloads Sub UpdateListAsync(ByVal listName As String, ByVal listProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal listVersion As String)
            Me.UpdateListAsync(listName, listProperties, newFields, updateFields, deleteFields, listVersion, Nothing)
        End Sub

        ''' <summary>
        ''' Starts UpdateList without blocking. The XmlNode arguments are placed in the array as is,
        ''' so a caller changing them before the request is written could change what gets sent.
        ''' </summary>
        Public Overloads Sub UpdateListAsync(ByVal listName As String, ByVal listProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal listVersion As String, ByVal userState As Object)
            If (Me.UpdateListOperationCompleted Is Nothing) Then
                Me.UpdateListOperationCompleted = AddressOf Me.OnUpdateListOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt47646Len20(), New Object() {listName, listProperties, newFields, updateFields, deleteFields, listVersion}, Me.UpdateListOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback for UpdateListAsync, wrapping the outcome in AsyncEventArgs25.
        ''' </summary>
        Private Sub OnUpdateListOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateListCompleted(Me, New AsyncEventArgs25(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes no arguments: New Object(-1) {} builds a zero-length array (upper bound -1), which
        ''' is what Invoke expects for a parameterless operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListCollection() As System.Xml.XmlNode
            ' The reply's first slot is the XmlNode the service returns for the whole collection.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt51344Len34(), New Object(-1) {})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Parameterless convenience overload; forwards Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetListCollectionAsync()
            Me.GetListCollectionAsync(Nothing)
        End Sub

        ''' <summary>
        ''' The only argument is userState, which the base class keeps alongside the pending call.
        ''' </summary>
        Public Overloads Sub GetListCollectionAsync(ByVal userState As Object)
            If (Me.GetListCollectionOperationCompleted Is Nothing) Then
                Me.GetListCollectionOperationCompleted = AddressOf Me.OnGetListCollectionOperationCompleted
            End If
            ' Passes a fresh zero-length array, the same as the blocking call.
            Me.InvokeAsync(StringTable.DecodeAt51344Len34(), New Object(-1) {}, Me.GetListCollectionOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetListCollectionCompleted with AsyncEventArgs10 when subscribed; otherwise the
        ''' outcome is discarded.
        ''' </summary>
        Private Sub OnGetListCollectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListCollectionCompleted(Me, New AsyncEventArgs10(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Seven arguments in fixed order. query, viewFields and queryOptions are XmlNode
        ''' fragments, while rowLimit and webID are plain strings sent as they are, so any number in
        ''' rowLimit must already be formatted as text by the caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListItems", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListItems(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal webID As String) As System.Xml.XmlNode
            ' Slot order listName, viewName, query, viewFields, rowLimit, queryOptions, webID
            ' mirrors the signature; swapping two string slots would go unnoticed by the compiler.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt50662Len24(), New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, webID})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Seven-argument form forwarding a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetListItemsAsync(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal webID As String)
            Me.GetListItemsAsync(listName, viewName, query, viewFields, rowLimit, queryOptions, webID, Nothing)
        End Sub

        ''' <summary>
        ''' Same seven slots as the blocking call plus userState, which is not part of the request.
        ''' </summary>
        Public Overloads Sub GetListItemsAsync(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal webID As String, ByVal userState As Object)
            If (Me.GetListItemsOperationCompleted Is Nothing) Then
                Me.GetListItemsOperationCompleted = AddressOf Me.OnGetListItemsOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt50662Len24(), New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, webID}, Me.GetListItemsOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback for GetListItemsAsync; AsyncEventArgs15 receives the results array
        ''' untouched.
        ''' </summary>
        Private Sub OnGetListItemsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListItemsCompleted(Me, New AsyncEventArgs15(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' since is a String here and is sent unparsed; contains is an XmlNode fragment. Four
        ''' arguments in total.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListItemChanges", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListItemChanges(ByVal listName As String, ByVal viewFields As System.Xml.XmlNode, ByVal since As String, ByVal contains As System.Xml.XmlNode) As System.Xml.XmlNode
            ' Array order listName, viewFields, since, contains follows the parameter list.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt48754Len36(), New Object() {listName, viewFields, since, contains})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetListItemChangesAsync(ByVal listName As String, ByVal viewFields As System.Xml.XmlNode, ByVal since As String, ByVal contains As System.Xml.XmlNode)
            Me.GetListItemChangesAsync(listName, viewFields, since, contains, Nothing)
        End Sub

        ''' <summary>
        ''' Lazily binds OnGetListItemChangesOperationCompleted before starting the request.
        ''' </summary>
        Public Overloads Sub GetListItemChangesAsync(ByVal listName As String, ByVal viewFields As System.Xml.XmlNode, ByVal since As String, ByVal contains As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.GetListItemChangesOperationCompleted Is Nothing) Then
                Me.GetListItemChangesOperationCompleted = AddressOf Me.OnGetListItemChangesOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt48754Len36(), New Object() {listName, viewFields, since, contains}, Me.GetListItemChangesOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Wraps the outcome in AsyncEventArgs12 for GetListItemChangesCompleted subscribers.
        ''' </summary>
        Private Sub OnGetListItemChangesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListItemChangesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListItemChangesCompleted(Me, New AsyncEventArgs12(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Nine arguments, the longest parameter list in this class. Unlike GetListItemChanges,
        ''' since is an XmlNode here, and directory is an XmlNode too.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListItemChangesWithKnowledge", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListItemChangesWithKnowledge(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal webID As String, ByVal directory As System.Xml.XmlNode, ByVal since As System.Xml.XmlNode) As System.Xml.XmlNode
            ' Nine slots in signature order; the async overload below builds an identical array.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt49898Len62(), New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, webID, directory, since})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Nine-argument convenience form forwarding Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetListItemChangesWithKnowledgeAsync(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal webID As String, ByVal directory As System.Xml.XmlNode, ByVal since As System.Xml.XmlNode)
            Me.GetListItemChangesWithKnowledgeAsync(listName, viewName, query, viewFields, rowLimit, queryOptions, webID, directory, since, Nothing)
        End Sub

        ''' <summary>
        ''' Starts the nine-argument request without blocking, after creating the completion
        ''' delegate if it is still Nothing.
        ''' </summary>
        Public Overloads Sub GetListItemChangesWithKnowledgeAsync(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal webID As String, ByVal directory As System.Xml.XmlNode, ByVal since As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.GetListItemChangesWithKnowledgeOperationCompleted Is Nothing) Then
                Me.GetListItemChangesWithKnowledgeOperationCompleted = AddressOf Me.OnGetListItemChangesWithKnowledgeOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt49898Len62(), New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, webID, directory, since}, Me.GetListItemChangesWithKnowledgeOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback raising GetListItemChangesWithKnowledgeCompleted with
        ''' AsyncEventArgs04.
        ''' </summary>
        Private Sub OnGetListItemChangesWithKnowledgeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListItemChangesWithKnowledgeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListItemChangesWithKnowledgeCompleted(Me, New AsyncEventArgs04(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' changeToken is a String; contains is an XmlNode and sits in the last of the eight array
        ''' slots.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListItemChangesSinceToken", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListItemChangesSinceToken(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal changeToken As String, ByVal contains As System.Xml.XmlNode) As System.Xml.XmlNode
            ' Same parameter order as the signature: listName, viewName, query, viewFields,
            ' rowLimit, queryOptions, changeToken, contains.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt48754Len56(), New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, changeToken, contains})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Eight-argument form forwarding a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetListItemChangesSinceTokenAsync(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal changeToken As String, ByVal contains As System.Xml.XmlNode)
            Me.GetListItemChangesSinceTokenAsync(listName, viewName, query, viewFields, rowLimit, queryOptions, changeToken, contains, Nothing)
        End Sub

        ''' <summary>
        ''' Lazily binds the completion handler, then hands the eight arguments to InvokeAsync.
        ''' </summary>
        Public Overloads Sub GetListItemChangesSinceTokenAsync(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal changeToken As String, ByVal contains As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.GetListItemChangesSinceTokenOperationCompleted Is Nothing) Then
                Me.GetListItemChangesSinceTokenOperationCompleted = AddressOf Me.OnGetListItemChangesSinceTokenOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt48754Len56(), New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, changeToken, contains}, Me.GetListItemChangesSinceTokenOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetListItemChangesSinceTokenCompleted with AsyncEventArgs03 when a handler
        ''' exists.
        ''' </summary>
        Private Sub OnGetListItemChangesSinceTokenOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListItemChangesSinceTokenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListItemChangesSinceTokenCompleted(Me, New AsyncEventArgs03(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Two arguments: the list name and an updates XmlNode sent as literal XML. The reply is
        ''' the service's XmlNode result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateListItems", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateListItems(ByVal listName As String, ByVal updates As System.Xml.XmlNode) As System.Xml.XmlNode
            ' The blocking path and UpdateListItemsAsync share this accessor.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt47646Len30(), New Object() {listName, updates})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards to the three-argument overload with Nothing.
        ''' </summary>
        Public Overloads Sub UpdateListItemsAsync(ByVal listName As String, ByVal updates As System.Xml.XmlNode)
            Me.UpdateListItemsAsync(listName, updates, Nothing)
        End Sub

        ''' <summary>
        ''' Starts UpdateListItems without blocking; the updates node is placed in the array by
        ''' reference.
        ''' </summary>
        Public Overloads Sub UpdateListItemsAsync(ByVal listName As String, ByVal updates As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.UpdateListItemsOperationCompleted Is Nothing) Then
                Me.UpdateListItemsOperationCompleted = AddressOf Me.OnUpdateListItemsOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt47646Len30(), New Object() {listName, updates}, Me.UpdateListItemsOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback for UpdateListItemsAsync, producing AsyncEventArgs08.
        ''' </summary>
        Private Sub OnUpdateListItemsOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateListItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateListItemsCompleted(Me, New AsyncEventArgs08(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' directory is a String here, unlike the XmlNode directory of
        ''' GetListItemChangesWithKnowledge; knowledge is an XmlNode.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateListItemsWithKnowledge", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateListItemsWithKnowledge(ByVal listName As String, ByVal updates As System.Xml.XmlNode, ByVal directory As String, ByVal knowledge As System.Xml.XmlNode) As System.Xml.XmlNode
            ' Array order listName, updates, directory, knowledge follows the signature.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt59240Len56(), New Object() {listName, updates, directory, knowledge})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub UpdateListItemsWithKnowledgeAsync(ByVal listName As String, ByVal updates As System.Xml.XmlNode, ByVal directory As String, ByVal knowledge As System.Xml.XmlNode)
            Me.UpdateListItemsWithKnowledgeAsync(listName, updates, directory, knowledge, Nothing)
        End Sub

        ''' <summary>
        ''' Lazily binds OnUpdateListItemsWithKnowledgeOperationCompleted before the request starts.
        ''' </summary>
        Public Overloads Sub UpdateListItemsWithKnowledgeAsync(ByVal listName As String, ByVal updates As System.Xml.XmlNode, ByVal directory As String, ByVal knowledge As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.UpdateListItemsWithKnowledgeOperationCompleted Is Nothing) Then
                Me.UpdateListItemsWithKnowledgeOperationCompleted = AddressOf Me.OnUpdateListItemsWithKnowledgeOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt59240Len56(), New Object() {listName, updates, directory, knowledge}, Me.UpdateListItemsWithKnowledgeOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises UpdateListItemsWithKnowledgeCompleted with AsyncEventArgs27.
        ''' </summary>
        Private Sub OnUpdateListItemsWithKnowledgeOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateListItemsWithKnowledgeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateListItemsWithKnowledgeCompleted(Me, New AsyncEventArgs27(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The XmlElement attribute with DataType base64Binary makes the serializer write message
        ''' as base64 text inside its element. The async overloads take the same Byte array without
        ''' repeating the attribute, because InvokeAsync takes its serialization details from this
        ''' attributed method.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddDiscussionBoardItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddDiscussionBoardItem(ByVal listName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal message As Byte()) As System.Xml.XmlNode
            ' Two slots: the list name and the raw bytes, which are encoded during serialization,
            ' not here.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt58262Len44(), New Object() {listName, message})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with Nothing as userState; message is passed through untouched.
        ''' </summary>
        Public Overloads Sub AddDiscussionBoardItemAsync(ByVal listName As String, ByVal message() As Byte)
            Me.AddDiscussionBoardItemAsync(listName, message, Nothing)
        End Sub

        ''' <summary>
        ''' Starts the upload without blocking, reusing the attribute metadata of the blocking
        ''' AddDiscussionBoardItem through the shared accessor.
        ''' </summary>
        Public Overloads Sub AddDiscussionBoardItemAsync(ByVal listName As String, ByVal message() As Byte, ByVal userState As Object)
            If (Me.AddDiscussionBoardItemOperationCompleted Is Nothing) Then
                Me.AddDiscussionBoardItemOperationCompleted = AddressOf Me.OnAddDiscussionBoardItemOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt58262Len44(), New Object() {listName, message}, Me.AddDiscussionBoardItemOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Builds AddDiscussionBoardItemCompletedEventArgs for subscribers of
        ''' AddDiscussionBoardItemCompleted.
        ''' </summary>
        Private Sub OnAddDiscussionBoardItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddDiscussionBoardItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddDiscussionBoardItemCompleted(Me, New AddDiscussionBoardItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Three string arguments: listName, folderUrl and wikiUrl. The reply comes back as an
        ''' XmlNode.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddWikiPage", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddWikiPage(ByVal listName As String, ByVal folderUrl As String, ByVal wikiUrl As String) As System.Xml.XmlNode
            ' Array order follows the signature; AddWikiPageAsync builds the same three slots.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt45192Len22(), New Object() {listName, folderUrl, wikiUrl})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub AddWikiPageAsync(ByVal listName As String, ByVal folderUrl As String, ByVal wikiUrl As String)
            Me.AddWikiPageAsync(listName, folderUrl, wikiUrl, Nothing)
        End Sub

        ''' <summary>
        ''' Lazily binds OnAddWikiPageOperationCompleted, then starts the request.
        ''' </summary>
        Public Overloads Sub AddWikiPageAsync(ByVal listName As String, ByVal folderUrl As String, ByVal wikiUrl As String, ByVal userState As Object)
            If (Me.AddWikiPageOperationCompleted Is Nothing) Then
                Me.AddWikiPageOperationCompleted = AddressOf Me.OnAddWikiPageOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt45192Len22(), New Object() {listName, folderUrl, wikiUrl}, Me.AddWikiPageOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises AddWikiPageCompleted with AddWikiPageCompletedEventArgs when subscribed.
        ''' </summary>
        Private Sub OnAddWikiPageOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddWikiPageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddWikiPageCompleted(Me, New AddWikiPageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Parameters are strlistID, strlistItemID and strFieldName. Request element names come
        ''' from these parameter names, so renaming them in the code changes the XML sent to the
        ''' service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetVersionCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVersionCollection(ByVal strlistID As String, ByVal strlistItemID As String, ByVal strFieldName As String) As System.Xml.XmlNode
            ' Three strings in signature order.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt44922Len40(), New Object() {strlistID, strlistItemID, strFieldName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetVersionCollectionAsync(ByVal strlistID As String, ByVal strlistItemID As String, ByVal strFieldName As String)
            Me.GetVersionCollectionAsync(strlistID, strlistItemID, strFieldName, Nothing)
        End Sub

        ''' <summary>
        ''' Starts GetVersionCollection without blocking after the usual one-time delegate setup.
        ''' </summary>
        Public Overloads Sub GetVersionCollectionAsync(ByVal strlistID As String, ByVal strlistItemID As String, ByVal strFieldName As String, ByVal userState As Object)
            If (Me.GetVersionCollectionOperationCompleted Is Nothing) Then
                Me.GetVersionCollectionOperationCompleted = AddressOf Me.OnGetVersionCollectionOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt44922Len40(), New Object() {strlistID, strlistItemID, strFieldName}, Me.GetVersionCollectionOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback wrapping the outcome in AsyncEventArgs18.
        ''' </summary>
        Private Sub OnGetVersionCollectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVersionCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVersionCollectionCompleted(Me, New AsyncEventArgs18(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Returns a String rather than XML, converted with CStr. The attachment bytes go as base64
        ''' text because of the DataType attribute on that parameter.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddAttachment", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddAttachment(ByVal listName As String, ByVal listItemID As String, ByVal fileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal attachment As Byte()) As String
            ' Four slots: listName, listItemID, fileName, then the raw attachment bytes.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt44500Len26(), New Object() {listName, listItemID, fileName, attachment})
            Return CStr(results(0))
        End Function

        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub AddAttachmentAsync(ByVal listName As String, ByVal listItemID As String, ByVal fileName As String, ByVal attachment() As Byte)
            Me.AddAttachmentAsync(listName, listItemID, fileName, attachment, Nothing)
        End Sub

        ''' <summary>
        ''' Starts the attachment upload without blocking; serialization of the bytes happens in the
        ''' base class, not here.
        ''' </summary>
        Public Overloads Sub AddAttachmentAsync(ByVal listName As String, ByVal listItemID As String, ByVal fileName As String, ByVal attachment() As Byte, ByVal userState As Object)
            If (Me.AddAttachmentOperationCompleted Is Nothing) Then
                Me.AddAttachmentOperationCompleted = AddressOf Me.OnAddAttachmentOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt44500Len26(), New Object() {listName, listItemID, fileName, attachment}, Me.AddAttachmentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises AddAttachmentCompleted with AddAttachmentCompletedEventArgs, passing the raw
        ''' results array.
        ''' </summary>
        Private Sub OnAddAttachmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddAttachmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddAttachmentCompleted(Me, New AddAttachmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Two string arguments, list name and item ID; returns the XmlNode reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetAttachmentCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAttachmentCollection(ByVal listName As String, ByVal listItemID As String) As System.Xml.XmlNode
            ' Same accessor as GetAttachmentCollectionAsync.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt56028Len46(), New Object() {listName, listItemID})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetAttachmentCollectionAsync(ByVal listName As String, ByVal listItemID As String)
            Me.GetAttachmentCollectionAsync(listName, listItemID, Nothing)
        End Sub

        ''' <summary>
        ''' Lazily binds OnGetAttachmentCollectionOperationCompleted and starts the request.
        ''' </summary>
        Public Overloads Sub GetAttachmentCollectionAsync(ByVal listName As String, ByVal listItemID As String, ByVal userState As Object)
            If (Me.GetAttachmentCollectionOperationCompleted Is Nothing) Then
                Me.GetAttachmentCollectionOperationCompleted = AddressOf Me.OnGetAttachmentCollectionOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt56028Len46(), New Object() {listName, listItemID}, Me.GetAttachmentCollectionOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback producing AsyncEventArgs23.
        ''' </summary>
        Private Sub OnGetAttachmentCollectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAttachmentCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAttachmentCollectionCompleted(Me, New AsyncEventArgs23(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Inside this method url names the parameter, not the class's Url property, because Visual
        ''' Basic names are case-insensitive and the parameter hides the member. It is sent as a
        ''' request argument and does not change the endpoint. Declared as a Sub, so nothing comes
        ''' back on success.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteAttachment", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteAttachment(ByVal listName As String, ByVal listItemID As String, ByVal url As String)
            ' Result of Invoke discarded; three string slots in signature order.
            Me.Invoke(StringTable.DecodeAt43636Len32(), New Object() {listName, listItemID, url})
        End Sub

        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub DeleteAttachmentAsync(ByVal listName As String, ByVal listItemID As String, ByVal url As String)
            Me.DeleteAttachmentAsync(listName, listItemID, url, Nothing)
        End Sub

        ''' <summary>
        ''' The url argument here is also the parameter, not the endpoint property, and goes into
        ''' the request array.
        ''' </summary>
        Public Overloads Sub DeleteAttachmentAsync(ByVal listName As String, ByVal listItemID As String, ByVal url As String, ByVal userState As Object)
            If (Me.DeleteAttachmentOperationCompleted Is Nothing) Then
                Me.DeleteAttachmentOperationCompleted = AddressOf Me.OnDeleteAttachmentOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt43636Len32(), New Object() {listName, listItemID, url}, Me.DeleteAttachmentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback for DeleteAttachmentAsync.
        ''' </summary>
        Private Sub OnDeleteAttachmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteAttachmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As with DeleteList, no results reach subscribers; only error, cancellation and
                ' userState.
                RaiseEvent DeleteAttachmentCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Boolean reply converted with CBool, so a Nothing result reads as False. checkoutToLocal
        ''' and lastmodified are strings passed through unconverted, so the caller must format them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CheckOutFile", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckOutFile(ByVal pageUrl As String, ByVal checkoutToLocal As String, ByVal lastmodified As String) As Boolean
            ' Three string slots in signature order.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt43304Len24(), New Object() {pageUrl, checkoutToLocal, lastmodified})
            Return CBool(results(0))
        End Function

        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub CheckOutFileAsync(ByVal pageUrl As String, ByVal checkoutToLocal As String, ByVal lastmodified As String)
            Me.CheckOutFileAsync(pageUrl, checkoutToLocal, lastmodified, Nothing)
        End Sub

        ''' <summary>
        ''' Starts CheckOutFile without blocking after the one-time delegate setup.
        ''' </summary>
        Public Overloads Sub CheckOutFileAsync(ByVal pageUrl As String, ByVal checkoutToLocal As String, ByVal lastmodified As String, ByVal userState As Object)
            If (Me.CheckOutFileOperationCompleted Is Nothing) Then
                Me.CheckOutFileOperationCompleted = AddressOf Me.OnCheckOutFileOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt43304Len24(), New Object() {pageUrl, checkoutToLocal, lastmodified}, Me.CheckOutFileOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises CheckOutFileCompleted with AsyncEventArgs05 carrying the unconverted results.
        ''' </summary>
        Private Sub OnCheckOutFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckOutFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckOutFileCompleted(Me, New AsyncEventArgs05(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Single pageUrl argument; the Boolean reply is converted with CBool, as in CheckOutFile.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UndoCheckOut", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UndoCheckOut(ByVal pageUrl As String) As Boolean
            ' One-slot array holding pageUrl.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt42710Len24(), New Object() {pageUrl})
            Return CBool(results(0))
        End Function

        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub UndoCheckOutAsync(ByVal pageUrl As String)
            Me.UndoCheckOutAsync(pageUrl, Nothing)
        End Sub

        ''' <summary>
        ''' Lazily binds OnUndoCheckOutOperationCompleted and starts the request.
        ''' </summary>
        Public Overloads Sub UndoCheckOutAsync(ByVal pageUrl As String, ByVal userState As Object)
            If (Me.UndoCheckOutOperationCompleted Is Nothing) Then
                Me.UndoCheckOutOperationCompleted = AddressOf Me.OnUndoCheckOutOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt42710Len24(), New Object() {pageUrl}, Me.UndoCheckOutOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback producing AsyncEventArgs31.
        ''' </summary>
        Private Sub OnUndoCheckOutOperationCompleted(ByVal arg As Object)
            If (Not (Me.UndoCheckOutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UndoCheckOutCompleted(Me, New AsyncEventArgs31(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' CheckinType is a String, so whatever values the service accepts must be supplied by the
        ''' caller as text. Returns a Boolean via CBool.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CheckInFile", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckInFile(ByVal pageUrl As String, ByVal comment As String, ByVal CheckinType As String) As Boolean
            ' Slots pageUrl, comment, CheckinType in signature order.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt42240Len22(), New Object() {pageUrl, comment, CheckinType})
            Return CBool(results(0))
        End Function

        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub CheckInFileAsync(ByVal pageUrl As String, ByVal comment As String, ByVal CheckinType As String)
            Me.CheckInFileAsync(pageUrl, comment, CheckinType, Nothing)
        End Sub

        ''' <summary>
        ''' Starts CheckInFile without blocking; the three strings travel unchanged.
        ''' </summary>
        Public Overloads Sub CheckInFileAsync(ByVal pageUrl As String, ByVal comment As String, ByVal CheckinType As String, ByVal userState As Object)
            If (Me.CheckInFileOperationCompleted Is Nothing) Then
                Me.CheckInFileOperationCompleted = AddressOf Me.OnCheckInFileOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt42240Len22(), New Object() {pageUrl, comment, CheckinType}, Me.CheckInFileOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises CheckInFileCompleted with AsyncEventArgs14 when subscribed.
        ''' </summary>
        Private Sub OnCheckInFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckInFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckInFileCompleted(Me, New AsyncEventArgs14(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Two strings, listName and filter, sent as text; returns the XmlNode reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListContentTypes", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListContentTypes(ByVal listName As String, ByVal filter As String) As System.Xml.XmlNode
            ' Same accessor as GetListContentTypesAsync below.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt41166Len38(), New Object() {listName, filter})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetListContentTypesAsync(ByVal listName As String, ByVal filter As String)
            Me.GetListContentTypesAsync(listName, filter, Nothing)
        End Sub

        ''' <summary>
        ''' Lazily binds OnGetListContentTypesOperationCompleted before starting.
        ''' </summary>
        Public Overloads Sub GetListContentTypesAsync(ByVal listName As String, ByVal filter As String, ByVal userState As Object)
            If (Me.GetListContentTypesOperationCompleted Is Nothing) Then
                Me.GetListContentTypesOperationCompleted = AddressOf Me.OnGetListContentTypesOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt41166Len38(), New Object() {listName, filter}, Me.GetListContentTypesOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback wrapping the outcome in AsyncEventArgs11.
        ''' </summary>
        Private Sub OnGetListContentTypesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListContentTypesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListContentTypesCompleted(Me, New AsyncEventArgs11(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' useVersion4Behavior carries XmlIgnoreAttribute, so the serializer does not write it as a
        ''' request element. It still has a slot in the object array so the array lines up with the
        ''' parameter list. getContentTypeProperties is an ordinary Boolean element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListContentTypesAndProperties", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListContentTypesAndProperties(ByVal listName As String, ByVal contentTypeId As String, ByVal folderUrl As String, ByVal getContentTypeProperties As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal useVersion4Behavior As Boolean) As System.Xml.XmlNode
            ' Five slots including the ignored flag; dropping that slot would shift nothing in the
            ' request but would break the positional match with the signature.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt41166Len64(), New Object() {listName, contentTypeId, folderUrl, getContentTypeProperties, useVersion4Behavior})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Five-argument form forwarding Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetListContentTypesAndPropertiesAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal folderUrl As String, ByVal getContentTypeProperties As Boolean, ByVal useVersion4Behavior As Boolean)
            Me.GetListContentTypesAndPropertiesAsync(listName, contentTypeId, folderUrl, getContentTypeProperties, useVersion4Behavior, Nothing)
        End Sub

        ''' <summary>
        ''' Starts the request without blocking. The async overloads take the XmlIgnore metadata
        ''' from the blocking method, so the flag is left out of the request here as well.
        ''' </summary>
        Public Overloads Sub GetListContentTypesAndPropertiesAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal folderUrl As String, ByVal getContentTypeProperties As Boolean, ByVal useVersion4Behavior As Boolean, ByVal userState As Object)
            If (Me.GetListContentTypesAndPropertiesOperationCompleted Is Nothing) Then
                Me.GetListContentTypesAndPropertiesOperationCompleted = AddressOf Me.OnGetListContentTypesAndPropertiesOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt41166Len64(), New Object() {listName, contentTypeId, folderUrl, getContentTypeProperties, useVersion4Behavior}, Me.GetListContentTypesAndPropertiesOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetListContentTypesAndPropertiesCompleted with AsyncEventArgs07.
        ''' </summary>
        Private Sub OnGetListContentTypesAndPropertiesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListContentTypesAndPropertiesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListContentTypesAndPropertiesCompleted(Me, New AsyncEventArgs07(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Two string arguments, list name and content type ID, returning the service's XmlNode.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListContentType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListContentType(ByVal listName As String, ByVal contentTypeId As String) As System.Xml.XmlNode
            ' Same accessor and slot order as the async path.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt40068Len36(), New Object() {listName, contentTypeId})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetListContentTypeAsync(ByVal listName As String, ByVal contentTypeId As String)
            Me.GetListContentTypeAsync(listName, contentTypeId, Nothing)
        End Sub

        ''' <summary>
        ''' Lazily binds OnGetListContentTypeOperationCompleted and starts the call.
        ''' </summary>
        Public Overloads Sub GetListContentTypeAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal userState As Object)
            If (Me.GetListContentTypeOperationCompleted Is Nothing) Then
                Me.GetListContentTypeOperationCompleted = AddressOf Me.OnGetListContentTypeOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt40068Len36(), New Object() {listName, contentTypeId}, Me.GetListContentTypeOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback producing AsyncEventArgs20.
        ''' </summary>
        Private Sub OnGetListContentTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListContentTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListContentTypeCompleted(Me, New AsyncEventArgs20(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Returns a String converted with CStr rather than XML. fields and contentTypeProperties
        ''' are XmlNode fragments; addToView is plain text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateContentType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateContentType(ByVal listName As String, ByVal displayName As String, ByVal parentType As String, ByVal fields As System.Xml.XmlNode, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal addToView As String) As String
            ' Six slots in signature order: listName, displayName, parentType, fields,
            ' contentTypeProperties, addToView.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt50792Len34(), New Object() {listName, displayName, parentType, fields, contentTypeProperties, addToView})
            Return CStr(results(0))
        End Function

        ''' <summary>
        ''' Six-argument form forwarding Nothing as userState.
        ''' </summary>
        Public Overloads Sub CreateContentTypeAsync(ByVal listName As String, ByVal displayName As String, ByVal parentType As String, ByVal fields As System.Xml.XmlNode, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal addToView As String)
            Me.CreateContentTypeAsync(listName, displayName, parentType, fields, contentTypeProperties, addToView, Nothing)
        End Sub

        ''' <summary>
        ''' Starts CreateContentType without blocking after the one-time delegate setup.
        ''' </summary>
        Public Overloads Sub CreateContentTypeAsync(ByVal listName As String, ByVal displayName As String, ByVal parentType As String, ByVal fields As System.Xml.XmlNode, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal addToView As String, ByVal userState As Object)
            If (Me.CreateContentTypeOperationCompleted Is Nothing) Then
                Me.CreateContentTypeOperationCompleted = AddressOf Me.OnCreateContentTypeOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt50792Len34(), New Object() {listName, displayName, parentType, fields, contentTypeProperties, addToView}, Me.CreateContentTypeOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises CreateContentTypeCompleted with AsyncEventArgs06, leaving the String result
        ''' inside the results array.
        ''' </summary>
        Private Sub OnCreateContentTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateContentTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateContentTypeCompleted(Me, New AsyncEventArgs06(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Seven arguments; the three field-change fragments and contentTypeProperties are XmlNode
        ''' values written as literal XML, while contentTypeId and addToView are strings.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateContentType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateContentType(ByVal listName As String, ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal addToView As String) As System.Xml.XmlNode
            ' Slot order mirrors the signature, with addToView last.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt38792Len34(), New Object() {listName, contentTypeId, contentTypeProperties, newFields, updateFields, deleteFields, addToView})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Seven-argument form forwarding a Nothing userState.
        ''' </summary>
        Public Overloads Sub UpdateContentTypeAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal addToView As String)
            Me.UpdateContentTypeAsync(listName, contentTypeId, contentTypeProperties, newFields, updateFields, deleteFields, addToView, Nothing)
        End Sub

        ''' <summary>
        ''' Starts UpdateContentType without blocking.
        ''' </summary>
        Public Overloads Sub UpdateContentTypeAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal addToView As String, ByVal userState As Object)
            If (Me.UpdateContentTypeOperationCompleted Is Nothing) Then
                Me.UpdateContentTypeOperationCompleted = AddressOf Me.OnUpdateContentTypeOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt38792Len34(), New Object() {listName, contentTypeId, contentTypeProperties, newFields, updateFields, deleteFields, addToView}, Me.UpdateContentTypeOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback producing AsyncEventArgs01.
        ''' </summary>
        Private Sub OnUpdateContentTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateContentTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateContentTypeCompleted(Me, New AsyncEventArgs01(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Unlike DeleteList, this returns an XmlNode reply, so its event args carry results.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteContentType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteContentType(ByVal listName As String, ByVal contentTypeId As String) As System.Xml.XmlNode
            ' Two string slots, list name and content type ID.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt38378Len34(), New Object() {listName, contentTypeId})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub DeleteContentTypeAsync(ByVal listName As String, ByVal contentTypeId As String)
            Me.DeleteContentTypeAsync(listName, contentTypeId, Nothing)
        End Sub

        ''' <summary>
        ''' Lazily binds OnDeleteContentTypeOperationCompleted and starts the request.
        ''' </summary>
        Public Overloads Sub DeleteContentTypeAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal userState As Object)
            If (Me.DeleteContentTypeOperationCompleted Is Nothing) Then
                Me.DeleteContentTypeOperationCompleted = AddressOf Me.OnDeleteContentTypeOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt38378Len34(), New Object() {listName, contentTypeId}, Me.DeleteContentTypeOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises DeleteContentTypeCompleted with AsyncEventArgs13 when subscribed.
        ''' </summary>
        Private Sub OnDeleteContentTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteContentTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteContentTypeCompleted(Me, New AsyncEventArgs13(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' newDocument is an XmlNode sent as literal XML, identified by listName and contentTypeId.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateContentTypeXmlDocument", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateContentTypeXmlDocument(ByVal listName As String, ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlNode) As System.Xml.XmlNode
            ' Three slots in signature order.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt48980Len56(), New Object() {listName, contentTypeId, newDocument})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub UpdateContentTypeXmlDocumentAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlNode)
            Me.UpdateContentTypeXmlDocumentAsync(listName, contentTypeId, newDocument, Nothing)
        End Sub

        ''' <summary>
        ''' Starts the request without blocking after creating the completion delegate if needed.
        ''' </summary>
        Public Overloads Sub UpdateContentTypeXmlDocumentAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.UpdateContentTypeXmlDocumentOperationCompleted Is Nothing) Then
                Me.UpdateContentTypeXmlDocumentOperationCompleted = AddressOf Me.OnUpdateContentTypeXmlDocumentOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt48980Len56(), New Object() {listName, contentTypeId, newDocument}, Me.UpdateContentTypeXmlDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback producing AsyncEventArgs24.
        ''' </summary>
        Private Sub OnUpdateContentTypeXmlDocumentOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateContentTypeXmlDocumentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateContentTypeXmlDocumentCompleted(Me, New AsyncEventArgs24(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes no contentTypeId, unlike UpdateContentTypeXmlDocument: only listName and a
        ''' newDocument XmlNode.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateContentTypesXmlDocument", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateContentTypesXmlDocument(ByVal listName As String, ByVal newDocument As System.Xml.XmlNode) As System.Xml.XmlNode
            ' Two slots, list name then the XML document node.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt59582Len58(), New Object() {listName, newDocument})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub UpdateContentTypesXmlDocumentAsync(ByVal listName As String, ByVal newDocument As System.Xml.XmlNode)
            Me.UpdateContentTypesXmlDocumentAsync(listName, newDocument, Nothing)
        End Sub

        ''' <summary>
        ''' Lazily binds OnUpdateContentTypesXmlDocumentOperationCompleted and starts the call.
        ''' </summary>
        Public Overloads Sub UpdateContentTypesXmlDocumentAsync(ByVal listName As String, ByVal newDocument As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.UpdateContentTypesXmlDocumentOperationCompleted Is Nothing) Then
                Me.UpdateContentTypesXmlDocumentOperationCompleted = AddressOf Me.OnUpdateContentTypesXmlDocumentOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt59582Len58(), New Object() {listName, newDocument}, Me.UpdateContentTypesXmlDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises UpdateContentTypesXmlDocumentCompleted with AsyncEventArgs32.
        ''' </summary>
        Private Sub OnUpdateContentTypesXmlDocumentOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateContentTypesXmlDocumentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateContentTypesXmlDocumentCompleted(Me, New AsyncEventArgs32(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Three strings: listName, contentTypeId and documentUri; returns the XmlNode reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteContentTypeXmlDocument", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteContentTypeXmlDocument(ByVal listName As String, ByVal contentTypeId As String, ByVal documentUri As String) As System.Xml.XmlNode
            ' Same slot order as the async path below.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt46814Len56(), New Object() {listName, contentTypeId, documentUri})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub DeleteContentTypeXmlDocumentAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal documentUri As String)
            Me.DeleteContentTypeXmlDocumentAsync(listName, contentTypeId, documentUri, Nothing)
        End Sub

        ''' <summary>
        ''' Starts the request without blocking.
        ''' </summary>
        Public Overloads Sub DeleteContentTypeXmlDocumentAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal documentUri As String, ByVal userState As Object)
            If (Me.DeleteContentTypeXmlDocumentOperationCompleted Is Nothing) Then
                Me.DeleteContentTypeXmlDocumentOperationCompleted = AddressOf Me.OnDeleteContentTypeXmlDocumentOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt46814Len56(), New Object() {listName, contentTypeId, documentUri}, Me.DeleteContentTypeXmlDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion callback producing AsyncEventArgs21.
        ''' </summary>
        Private Sub OnDeleteContentTypeXmlDocumentOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteContentTypeXmlDocumentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteContentTypeXmlDocumentCompleted(Me, New AsyncEventArgs21(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Argument order differs from the other content-type calls: webUrl comes first and
        ''' listName last, and the array mirrors that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ApplyContentTypeToList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ApplyContentTypeToList(ByVal webUrl As String, ByVal contentTypeId As String, ByVal listName As String) As System.Xml.XmlNode
            ' Slots webUrl, contentTypeId, listName; putting listName first by habit would send
            ' the values under the wrong elements.
            Dim results() As Object = Me.Invoke(StringTable.DecodeAt35202Len44(), New Object() {webUrl, contentTypeId, listName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub ApplyContentTypeToListAsync(ByVal webUrl As String, ByVal contentTypeId As String, ByVal listName As String)
            Me.ApplyContentTypeToListAsync(webUrl, contentTypeId, listName, Nothing)
        End Sub

        ''' <summary>
        ''' Lazily binds OnApplyContentTypeToListOperationCompleted and starts the request.
        ''' </summary>
        Public Overloads Sub ApplyContentTypeToListAsync(ByVal webUrl As String, ByVal contentTypeId As String, ByVal listName As String, ByVal userState As Object)
            If (Me.ApplyContentTypeToListOperationCompleted Is Nothing) Then
                Me.ApplyContentTypeToListOperationCompleted = AddressOf Me.OnApplyContentTypeToListOperationCompleted
            End If
            Me.InvokeAsync(StringTable.DecodeAt35202Len44(), New Object() {webUrl, contentTypeId, listName}, Me.ApplyContentTypeToListOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises ApplyContentTypeToListCompleted with ApplyContentTypeToListCompletedEventArgs
        ''' when a handler is attached.
        ''' </summary>
        Private Sub OnApplyContentTypeToListOperationCompleted(ByVal arg As Object)
            If (Not (Me.ApplyContentTypeToListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ApplyContentTypeToListCompleted(Me, New ApplyContentTypeToListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Passes straight to the base class, which cancels the pending call started with this
        ''' userState; the matching completed event then reports Cancelled. Shadows the base member,
        ''' but since it only delegates, the behaviour is the same through either reference type.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Decides whether an endpoint counts as local for credential purposes. It returns True
        ''' only when the URL's port is 1024 or higher and its host equals the StringTable value,
        ''' compared ordinally and ignoring case. Example: that host on port 8080 gives True. The
        ''' same host with no explicit port reports the scheme default, 80 for http, and gives
        ''' False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Inside this function url is the parameter, not the class's Url property.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing or the String.Empty instance returns False before any parsing, which
                ' lets the Url setter test a base Url that has not been set yet.
                Return false
            End If
            ' Any other string must parse as an absolute URI. A relative or malformed string
            ' throws UriFormatException here, which propagates out of the constructor or the Url
            ' setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions are required; AndAlso skips the host comparison when the port is
            ' below 1024.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, StringTable.DecodeAt34284Len18(), System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Every URL failing either test, including every host other than the StringTable
            ' value, counts as not local.
            Return false
        End Function
    End Class

End Namespace
