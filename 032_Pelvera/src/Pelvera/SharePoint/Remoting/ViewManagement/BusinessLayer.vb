' Carries the outcome of asynchronous remote calls for view, web and Web Part page management back
' to the code that handles their completion. Each class pairs an object array of returned values
' with the error, cancellation flag and caller state kept by AsyncCompletedEventArgs. A handler
' reads Result, which first checks that base state and throws if the call failed or was cancelled,
' then converts the first array element to the operation's return type: XmlNode, String, Guid or
' CustomizedPageStatus. The classes share no state; each instance holds only the array given to
' its constructor, and only code in the same assembly can call that constructor.
Imports System.Web
Imports System.Xml
Imports System.Web.Services.Protocols
Imports System.Web.Services
Imports System.ComponentModel
Imports System.Web.Services.Description
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.ViewManagement

''' <summary>
''' Completion data for one call: the base class keeps the error, cancel flag and caller state, and
''' this class adds the returned values. DebuggerStepThrough makes the debugger step over its
''' members, and DesignerCategory("code") opens the class in code view rather than a designer.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetViewHtmlCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Holds a reference to the array the creator passed, not a copy, so a later change to that
    ''' array's first element shows up in Result. Only the constructor writes this field.
    ''' </summary>
    Private results As Object()

    ''' <summary>
    ''' Friend, so only code in the same assembly can build one; handlers just receive it.
    ''' </summary>
    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        ' Visual Basic requires the base constructor call to come first; it stores exception,
        ' cancelled and userState, which RaiseExceptionIfNecessary and UserState read later.
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            ' Throws before any cast if the call failed or was cancelled: a non-null Error is
            ' rethrown wrapped in a TargetInvocationException with Error as its inner exception,
            ' otherwise a True Cancelled raises InvalidOperationException.
            Me.RaiseExceptionIfNecessary()
            ' Only element 0 is read, and any further elements are ignored. An XmlElement or
            ' XmlDocument passes this reference cast unchanged, Nothing yields Nothing, and a
            ' String element throws InvalidCastException.
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Holds the XmlNode reply of one AddView call together with its completion state.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AddViewCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    ''' <summary>
    ''' A Nothing results array is accepted here without checks; the failure only appears when
    ''' Result indexes it, as a NullReferenceException.
    ''' </summary>
    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            ' This check runs on every read of Result, so a failed call throws each time the
            ' property is touched. Testing Error and Cancelled first lets a handler branch without
            ' a Try block.
            Me.RaiseExceptionIfNecessary()
            ' The cast is redone on each access rather than cached, so repeated reads return the
            ' same node reference as long as the array is unchanged.
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is the XmlNode returned by the collection query.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetViewCollectionCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Needs at least one element when the call succeeded; an empty array makes Result throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private results As Object()

    ''' <summary>
    ''' userState is the token the caller supplied when starting the call. It is handed back through
    ''' UserState so that a handler can tell concurrent calls apart.
    ''' </summary>
    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            ' Error is checked before Cancelled, so a call that both failed and was cancelled
            ' reports the TargetInvocationException, not the InvalidOperationException.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Pairs the XmlNode reply of an UpdateView call with its completion state.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UpdateViewCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    ''' <summary>
    ''' ReadOnly with no setter, so the value can only come from the array given at construction.
    ''' </summary>
    Public ReadOnly Property Result() As XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            ' A reference conversion: with results = {doc} and doc an XmlDocument, this returns
            ' doc itself typed as XmlNode, so edits made through Result also change doc.
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Completion data with an XmlNode Result, built like the other view classes.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UpdateViewHtmlCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    ''' <summary>
    ''' On success, exception is Nothing and cancelled is False, so Result goes straight to the
    ''' cast.
    ''' </summary>
    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            ' When the base holds an Error, reading Result raises here before the array is
            ' touched. An empty or Nothing array on a failed call therefore causes no second
            ' exception.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Matches UpdateViewHtmlCompletedEventArgs except in name; both expose an XmlNode Result.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UpdateViewHtml2CompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            ' A cancelled call stops here with InvalidOperationException, even if results was
            ' filled.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class
End Namespace

Namespace Pelvera.SharePoint.Remoting.WebManagement

''' <summary>
''' Opens the web management group; the members work as in the view classes, with the result type
''' varying per operation.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetWebCollectionCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    ''' <summary>
    ''' The four arguments are stored or forwarded without validation; any problem in results only
    ''' surfaces when Result is read.
    ''' </summary>
    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            ' Nothing in element 0 is legal and simply returns Nothing, so a handler should
            ' null-check the node before reading its children.
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is one XmlNode reply.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetWebCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            ' Guard first, cast second: reversing the two would let a failed call surface as a
            ' cast or index error instead of its real exception.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Completion data holding the XmlNode reply for a list template query.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetListTemplatesCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            ' If Cancelled is True and Error is Nothing, this line throws
            ' InvalidOperationException, so a cancelled call never reaches the cast.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose XmlNode Result covers the sub-web query.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetAllSubWebCollectionCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            ' A reply of another node type, such as XmlAttribute, still passes, because every DOM
            ' node type derives from XmlNode.
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' The first class in this group whose Result is text rather than a node.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class WebUrlFromPageUrlCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    ''' <summary>
    ''' Typed String, so handlers get text with no XML parsing needed.
    ''' </summary>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            ' CType from Object to String goes through the Visual Basic runtime conversion, not a
            ' plain cast. For example, a boxed Integer 5 in element 0 yields "5", True yields
            ' "True", and Nothing yields Nothing.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data holding an XmlNode reply for the content type listing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetContentTypesCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            ' An XmlNode is returned as the same object, so handlers share it with anything else
            ' holding the array.
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Completion data for a single content type, exposed as an XmlNode.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetContentTypeCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Unlike its Get, Update and Delete neighbours, this class exposes a String Result, not an
''' XmlNode.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class CreateContentTypeCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            ' An element with no defined string conversion, such as an XmlNode, makes the runtime
            ' conversion throw InvalidCastException instead of returning text.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is the XmlNode reply of a content type update.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UpdateContentTypeCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is the XmlNode reply of a content type deletion.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class DeleteContentTypeCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' XmlNode-typed completion data for the XML document update call.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UpdateContentTypeXmlDocumentCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' XmlNode-typed completion data for the XML document removal call.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class RemoveContentTypeXmlDocumentCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is an XmlNode describing columns.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetColumnsCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is the XmlNode reply to a columns update.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UpdateColumnsCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' The only class here whose Result is typed CustomizedPageStatus.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetCustomizedPageStatusCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    ''' <summary>
    ''' Unlike the XmlNode and String classes, the return type here is CustomizedPageStatus.
    ''' </summary>
    Public ReadOnly Property Result() As CustomizedPageStatus
        Get
            ' This guard also protects the CustomizedPageStatus cast, so a failed call never
            ' yields a value from a partly filled array.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),CustomizedPageStatus)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetActivatedFeaturesCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            ' Same Visual Basic string conversion as the other String classes: a boxed number
            ' becomes its text, and Nothing stays Nothing.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class
End Namespace

Namespace Pelvera.SharePoint.Remoting.WebPartPagesManagement

''' <summary>
''' Opens the Web Part page group; every class in it exposes a String, a Guid or an XmlNode Result.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetWebPartPageDocumentCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Same contract as the other results fields: element 0 carries the return value.
    ''' </summary>
    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            ' For a String reply the conversion returns the same string instance, unchanged.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetWebPartPageCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class RenderWebPartForEditCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Returns its data as a String, not an XmlNode, so a handler that needs a DOM must load the text
''' itself.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetXmlDataFromDataSourceCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetFormCapabilityFromDataSourceControlCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Like GetXmlDataFromDataSource, returns text that a handler parses itself if it needs XML.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetExpandedListViewXmlCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetDataFromDataSourceControlCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class FetchLegalWorkflowActionsCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String; reading it after a failed call throws instead of
''' returning text.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ValidateWorkflowMarkupAndCreateSupportObjectsCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AssociateWorkflowMarkupCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class RemoveWorkflowAssociationCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ConvertWebPartFormatCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetAssemblyMetaDataCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetBindingResourceDataCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ExecuteProxyUpdatesCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' One of the two classes in this file whose Result is a Guid.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AddWebPartToZoneCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    ''' <summary>
    ''' Guid is a value type, so each read hands the caller its own copy, and Result can never be
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property Result() As Global.System.Guid
        Get
            Me.RaiseExceptionIfNecessary()
            ' Unboxes element 0 as a Guid; an element holding some other type, such as a String,
            ' throws InvalidCastException.
            Return CType(Me.results(0),Global.System.Guid)
        End Get
    End Property
End Class

''' <summary>
''' The other Guid-typed class, with the same unboxing as AddWebPartToZoneCompletedEventArgs.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AddWebPartCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As Global.System.Guid
        Get
            ' Because Guid cannot be Nothing, this check is the only way a handler learns that no
            ' identifier was returned.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),Global.System.Guid)
        End Get
    End Property
End Class

''' <summary>
''' Completion data whose Result is a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetWebPartCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Matches GetWebPartCompletedEventArgs except in name; both return a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetWebPart2CompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' The last class, and the only one in this group with an XmlNode Result.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetCustomControlListCompletedEventArgs
    Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results As Object(), ByVal exception As Global.System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            ' The reference cast applies here: an XmlNode subtype passes as is, Nothing stays
            ' Nothing, and any non-node value throws InvalidCastException.
            Return CType(Me.results(0),XmlNode)
        End Get
    End Property
End Class
End Namespace
