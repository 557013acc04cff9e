' Declares one SOAP header type and six completion-argument types for asynchronous calls.
' SPServiceHeader carries four string values and any unmapped XML attributes, and it is sent with
' a request as a SOAP header. Each completion class keeps the object array that a finished call
' produced, along with the error, cancel flag and user state that its base class stores. Its one
' typed getter first rethrows any stored failure and only then casts slot 0 of that array.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.ROMDefinitionManagement

    ''' <summary>
    ''' The type is serialized in the SharePoint SOAP namespace. Inheriting SoapHeader adds the base
    ''' MustUnderstand and Actor settings. IsNullable False keeps a null value from being written as
    ''' an xsi:nil element.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", IsNullable:=False)> _
    Public Class SPServiceHeader
        Inherits System.Web.Services.Protocols.SoapHeader

        ''' <summary>
        ''' This backs ServiceTicket, and the other three string fields work the same way. Each
        ''' starts as Nothing, and the serializer leaves a Nothing string member out of the header
        ''' rather than writing an empty element.
        ''' </summary>
        Private ServiceTicketField As String

        Private ServiceParityField As String

        Private ServiceVersionField As String

        Private ServiceDisplayNameField As String

        ''' <summary>
        ''' This is Nothing until the serializer finds attributes on the header element that no
        ''' named property claims.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute

        Public Property ServiceTicket() As String
            Get
                Return Me.ServiceTicketField
            End Get
            Set(value As String)
                Me.ServiceTicketField = value
            End Set
        End Property

        Public Property ServiceParity() As String
            Get
                Return Me.ServiceParityField
            End Get
            Set(value As String)
                Me.ServiceParityField = value
            End Set
        End Property

        Public Property ServiceVersion() As String
            Get
                Return Me.ServiceVersionField
            End Get
            Set(value As String)
                Me.ServiceVersionField = value
            End Set
        End Property

        Public Property ServiceDisplayName() As String
            Get
                Return Me.ServiceDisplayNameField
            End Get
            Set(value As String)
                Me.ServiceDisplayNameField = value
            End Set
        End Property

        ''' <summary>
        ''' On read, unmatched attributes are gathered here, and on write they are emitted again. A
        ''' header that is read and then resent therefore keeps attributes this class has no
        ''' property for.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()> _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set(value As System.Xml.XmlAttribute())
                Me.anyAttrField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class VerifyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The array belongs to the finished call, and this class reads only slot 0, the call's
        ''' return value.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly builds these arguments. The
        ''' base constructor records the error, cancel flag and user state that
        ''' RaiseExceptionIfNecessary checks later.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                ' This check runs before the array is touched. A cancelled call throws
                ' InvalidOperationException, and a failed one throws TargetInvocationException
                ' wrapping the stored error. On those paths results, which may be Nothing, is
                ' never indexed.
                Me.RaiseExceptionIfNecessary()
                ' CType turns a Nothing slot into False. A call that produced no value therefore
                ' reads as False instead of raising an error.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class HasUniqueAclCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As AclType
            Get
                Me.RaiseExceptionIfNecessary()
                ' The shape matches VerifyCompletedEventArgs, except that slot 0 is cast to
                ' AclType. CType throws InvalidCastException if the slot holds something that does
                ' not convert.
                Return CType(Me.results(0), AclType)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class CreateWebCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                ' The getter reads the same slot the same way as the Verify result, so an empty
                ' slot also reads as False here.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetWebDefinitionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As WebDefintionDetails
            Get
                Me.RaiseExceptionIfNecessary()
                ' The cast is to a class type, so an empty slot comes back as Nothing rather than
                ' a default value. Callers must test for Nothing before reading members.
                Return CType(Me.results(0), WebDefintionDetails)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class UpdateWebCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                ' The getter rethrows a stored error or cancellation before the cast, exactly like
                ' the other Boolean results in this file.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class UpdateListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                ' As with UpdateWeb, a False here can mean either a returned False or a slot left
                ' empty.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class
End Namespace
