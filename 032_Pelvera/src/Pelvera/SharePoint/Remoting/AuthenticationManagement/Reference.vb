' Defines the client-side types that carry results of SharePoint authentication SOAP calls.
' LoginResult is mapped by XmlSerializer onto the SharePoint SOAP namespace and holds a login's
' cookie name, error code and timeout in seconds. The two event-argument classes wrap the object
' array from an asynchronous Login or Mode call. Their Result getters surface the call's failure
' or cancellation before reading the first array element.
Namespace Pelvera.SharePoint.Remoting.AuthenticationManagement
    
    ''' <summary>
    ''' The XmlType namespace must match the service's schema, or deserialization will not bind the
    ''' response elements to these properties.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class LoginResult
        
        Private cookieNameField As String
        
        ''' <summary>
        ''' Always holds a value, since an enum field defaults to its zero member when the response
        ''' omits it.
        ''' </summary>
        Private errorCodeField As LoginErrorCode
        
        Private timeoutSecondsField As Integer
        
        Public Property CookieName() As String
            Get
                Return Me.cookieNameField
            End Get
            Set
                Me.cookieNameField = value
            End Set
        End Property
        
        Public Property ErrorCode() As LoginErrorCode
            Get
                Return Me.errorCodeField
            End Get
            Set
                Me.errorCodeField = value
            End Set
        End Property
        
        Public Property TimeoutSeconds() As Integer
            Get
                Return Me.timeoutSecondsField
            End Get
            Set
                Me.timeoutSecondsField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The base class keeps exception, cancelled and userState, so Error and Cancelled can be
        ''' checked before Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LoginResult
            Get
                ' Throws if the call failed or was cancelled, so results(0) is read only after a
                ' successful call.
                Me.RaiseExceptionIfNecessary
                ' Slot 0 holds the call's return value; a Nothing entry yields Nothing here.
                Return CType(Me.results(0),LoginResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ModeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As AuthenticationMode
            Get
                Me.RaiseExceptionIfNecessary
                ' Unlike the LoginResult cast, a Nothing entry converts to the enum's zero value
                ' instead of Nothing.
                Return CType(Me.results(0),AuthenticationMode)
            End Get
        End Property
    End Class
    
End Namespace
