' Holds the typed result wrappers and handler signatures for asynchronous web service calls, plus
' a WCF contract for checking entitlement tokens. Each CompletedEventArgs class takes the raw
' object array that a finished call hands back and keeps it with the error, cancel flag and caller
' state. Its Result property returns element 0 as a String, Guid or XmlNode. Reading Result first
' calls RaiseExceptionIfNecessary, so a value comes back only when the call neither failed nor was
' cancelled. The delegate types are the handler shapes that receive these objects as e.
' IVerificationService declares two operations that send a token and get a
' VerifyEntitlementTokenResponse back. The classes share no state; the only ordering rule is that
' the array must hold at least one element before Result is read.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.ServiceModel

Namespace ServiceResults

    ''' <summary>
    ''' Wraps the completion of one asynchronous call whose reply is a single string, and is the
    ''' argument type TextResultEventHandler receives. DebuggerStepThrough makes the debugger pass
    ''' over its members instead of stepping into them.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class TextResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw reply values in the order the call produced them. Only index 0 is ever read. The
        ''' array is kept by reference, not copied, so a later write into the caller's array changes
        ''' what Result returns.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only code in this assembly can build these. The base class stores exception,
        ''' cancelled and userState and exposes them as Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Read-only and not cached: each read repeats the check and the cast, so a failed call
        ''' throws on every access, not just the first.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                ' Throws before touching the array. It raises a TargetInvocationException wrapping
                ' Error when the call failed, or an InvalidOperationException when it was
                ' cancelled. Handlers should test Error and Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                ' A Nothing array gives NullReferenceException and an empty one gives
                ' IndexOutOfRangeException; a Nothing element simply returns Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Paired with LabelResultEventHandler. Its Result is also a String, but it is a distinct type,
    ''' so a handler written for the text wrapper cannot be attached to a label event.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class LabelResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Set once by the constructor and never reassigned. No member checks its length, so
        ''' whoever builds this object must supply at least one element.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' No validation happens here. A Nothing array is accepted without complaint and fails only
        ''' when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' On a cancelled call this throws InvalidOperationException even if the array
                ' holds a value, so the reply cannot be reached once Cancelled is True.
                Me.RaiseExceptionIfNecessary
                ' For results = {"abc"} this returns "abc". For {Nothing} it returns Nothing
                ' without error, so handlers must allow for a null string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wrapper handed to TokenResultEventHandler; the reply is the first array element read as a
    ''' String.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class TokenResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' When exception is not Nothing, Result can no longer be read, whatever the array holds.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' A failed call shows up here as a TargetInvocationException whose InnerException
                ' is the original error, not as the original exception itself.
                Me.RaiseExceptionIfNecessary
                ' Any array elements past index 0 are ignored.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Argument type for CodeResultEventHandler, returning the first element of the reply as a
    ''' String.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CodeResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' userState is the object the caller supplied when it started the call. UserState hands it
        ''' back untouched, so one handler can tell concurrent calls apart.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Under Option Strict Off, CType converts rather than rejects: a boxed Integer 42
                ' in slot 0 comes back as "42".
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for MessageResultEventHandler, with a String result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class MessageResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' If Error is Nothing and Cancelled is False, this check does nothing and the cast
                ' below runs directly.
                Me.RaiseExceptionIfNecessary
                ' Returns the element itself; no trimming or decoding is applied.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for TitleResultEventHandler; it keeps the reply array and yields slot 0
    ''' as a String.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class TitleResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The array is stored as passed, so building one shared array for several of these objects
        ''' makes them all report the same value.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' This guard is what stops a handler from quietly using a partial or default reply
                ' after an error.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for SummaryResultEventHandler, with a String result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class SummaryResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' The exception raised here differs by outcome: TargetInvocationException for an
                ' error, InvalidOperationException for a cancel.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for DescriptionResultEventHandler; Result is slot 0 as a String.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class DescriptionResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Result runs the check and cast on every read, so handlers that need the value
                ' more than once can keep it in a local.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for UrlResultEventHandler. Result is the raw string in slot 0 and is not
    ''' parsed into a Uri.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class UrlResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' A caller that needs a Uri must convert this string itself and handle a Nothing
                ' value.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for KeyResultEventHandler, with a String result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class KeyResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the string exactly as received; nothing here changes its case or checks
                ' its format.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for NameResultEventHandler, with a String result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class NameResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' For results = {"x", "y"} this returns "x"; the second element is never seen.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for IdentifierResultEventHandler, the first wrapper here whose Result is
    ''' a Guid value rather than a reference type.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class IdentifierResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' For this wrapper, slot 0 is expected to hold a boxed Guid.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Guid
            Get
                Me.RaiseExceptionIfNecessary
                ' Guid is not a Visual Basic intrinsic type, so this CType unboxes instead of
                ' parsing. A Guid held in text form in slot 0 throws InvalidCastException here.
                Return CType(Me.results(0),System.Guid)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for GuidResultEventHandler. It has the same Guid-returning shape as the
    ''' identifier wrapper but is a separate type.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GuidResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Guid
            Get
                ' Errors and cancels are raised before the unboxing, so an InvalidCastException
                ' here always means the call succeeded but slot 0 was not a Guid.
                Me.RaiseExceptionIfNecessary
                ' The Guid is a value type, so the caller gets its own copy; changing it does not
                ' affect the array.
                Return CType(Me.results(0),System.Guid)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for PathResultEventHandler, with a String result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class PathResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The path text is returned as received, with no normalisation of separators.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for ValueResultEventHandler, with a String result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ValueResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Non-string elements go through the runtime's string conversion, so the result
                ' may come from a number or boolean rather than text.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for NodeResultEventHandler. Result is an XmlNode, so the reply reaches
    ''' the handler as live XML rather than text.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class NodeResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 0 must be an XmlNode or a subclass such as XmlElement; anything else throws
                ' InvalidCastException. The same node instance is returned on every read, so edits
                ' to it persist.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for ElementResultEventHandler. The result type is declared as XmlNode,
    ''' not XmlElement.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ElementResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                ' A handler that needs XmlElement members must cast the returned node further
                ' itself.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for AttributeResultEventHandler, returning slot 0 as an XmlNode.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class AttributeResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing element returns Nothing, so handlers must check for it before reading
                ' any node properties.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for FragmentResultEventHandler, with an XmlNode result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class FragmentResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                ' The node is handed back by reference, so changes made by one handler are seen by
                ' any later reader of the same args.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for ContentResultEventHandler, with a String result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ContentResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' If the content holds markup, it is still returned as plain text; no XML parsing
                ' is done here.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for ReasonResultEventHandler, with a String result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ReasonResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Follows the same check-then-cast rule as the other string wrappers.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

End Namespace

Namespace ServiceResultNodes

    ''' <summary>
    ''' Completion argument for BodyNodeEventHandler, yielding the reply as an XmlNode. The
    ''' node-returning wrappers are gathered in this namespace.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class BodyNodeResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast accepts any XmlNode subclass, and the returned instance is shared with
                ' the array.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for HeaderNodeEventHandler, with an XmlNode result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class HeaderNodeResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                ' If the call failed or was cancelled, this line is never reached.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for FooterNodeEventHandler, with an XmlNode result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class FooterNodeResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 0 that is not an XmlNode throws InvalidCastException.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for ItemNodeEventHandler, with an XmlNode result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ItemNodeResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                ' Only one node is returned. If the reply holds several items, they come back as
                ' children of this node, not as separate elements of the array.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for ListNodeEventHandler, with an XmlNode result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ListNodeResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for TableNodeEventHandler, with an XmlNode result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class TableNodeResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion argument for CellNodeEventHandler, with an XmlNode result.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CellNodeResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                ' As with the other node wrappers, a Nothing element returns Nothing rather than
                ' throwing.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

End Namespace

Namespace FormServicesProxies

    ''' <summary>
    ''' Handler shape whose e is a DesignCheckerInformationCompletedEventArgs; the sender is
    ''' whatever object raised the event.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub AnswerResultEventHandler(ByVal sender As Object, ByVal e As DesignCheckerInformationCompletedEventArgs)

    ''' <summary>
    ''' Handler shape whose e is a MessagesCompletedEventArgs.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub VersionResultEventHandler(ByVal sender As Object, ByVal e As MessagesCompletedEventArgs)

    ''' <summary>
    ''' Handler shape whose e is a StringResultCompletedEventArgs.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub StatusResultEventHandler(ByVal sender As Object, ByVal e As StringResultCompletedEventArgs)

    ''' <summary>
    ''' Handler shape whose e is a DesignCheckerCompletedEventArgs.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub LicenseResultEventHandler(ByVal sender As Object, ByVal e As DesignCheckerCompletedEventArgs)

    ''' <summary>
    ''' Handler shape whose e is a UserSolutionActivationStatusCompletedEventArgs.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ProductResultEventHandler(ByVal sender As Object, ByVal e As UserSolutionActivationStatusCompletedEventArgs)

End Namespace

Namespace LicenseVerification

    ''' <summary>
    ''' A client endpoint in configuration binds to this contract by naming the ConfigurationName
    ''' string as its contract.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ServiceModel.ServiceContractAttribute(ConfigurationName:="LicenseVerificationService.IVerificationService")>  _
    Public Interface IVerificationService

        ''' <summary>
        ''' The Action and ReplyAction strings route the request and the reply. Together with the
        ''' fault names and namespaces, they must match the service exactly. The &amp; _ splits only
        ''' break long literals across lines and do not change their values. Callers can catch
        ''' FaultException(Of ServiceInternalErrorFault) and FaultException(Of
        ''' ServiceUnavailableFault) to tell the two declared failure kinds apart.
        ''' </summary>
        <Global.System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IVerificationService/VerifyEntitlementToken", ReplyAction:="http://tempuri.org/IVerificationService/VerifyEntitlementTokenResponse"),  _
         Global.System.ServiceModel.FaultContractAttribute(GetType(Global.Pelvera.SharePoint.Remoting.LicenseVerificationService.ServiceInternalErrorFault), Action:="http://tempuri.org/IVerificationService/VerifyEntitlementTokenServiceInternalErrorFaultFau"& _ 
            "lt", Name:="ServiceInternalErrorFault", [Namespace]:="http://schemas.datacontract.org/2004/07/Microsoft.OfficeMarketplace.ServicePlatform.Com"& _ 
            "mon.Fault"),  _
         Global.System.ServiceModel.FaultContractAttribute(GetType(Global.Pelvera.SharePoint.Remoting.LicenseVerificationService.ServiceUnavailableFault), Action:="http://tempuri.org/IVerificationService/VerifyEntitlementTokenServiceUnavailableFaultFaul"& _ 
            "t", Name:="ServiceUnavailableFault", [Namespace]:="http://schemas.datacontract.org/2004/07/Microsoft.OfficeMarketplace.ServicePlatform.Com"& _ 
            "mon.Fault")>  _
        Function VerifyEntitlementToken(ByVal request As Global.Pelvera.SharePoint.Remoting.LicenseVerificationService.VerifyEntitlementTokenRequest) As Global.Pelvera.SharePoint.Remoting.LicenseVerificationService.VerifyEntitlementTokenResponse

        ''' <summary>
        ''' Takes the token as a plain string instead of a request object and declares no fault
        ''' contracts, so errors from this operation reach the caller as a general FaultException,
        ''' not a typed one.
        ''' </summary>
        <Global.System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IVerificationService/VerifyEntitlementTokenRest", ReplyAction:="http://tempuri.org/IVerificationService/VerifyEntitlementTokenRestResponse")>  _
        Function VerifyEntitlementTokenRest(ByVal token As String) As Global.Pelvera.SharePoint.Remoting.LicenseVerificationService.VerifyEntitlementTokenResponse
    End Interface

End Namespace

Namespace ServiceResultNodes

    ''' <summary>
    ''' Handler for body node completions; e.Result gives the XmlNode once Error and Cancelled have
    ''' been checked.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub BodyNodeEventHandler(ByVal sender As Object, ByVal e As BodyNodeResultCompletedEventArgs)

    ''' <summary>
    ''' Handler for footer node completions.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub FooterNodeEventHandler(ByVal sender As Object, ByVal e As FooterNodeResultCompletedEventArgs)

    ''' <summary>
    ''' Handler for item node completions.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ItemNodeEventHandler(ByVal sender As Object, ByVal e As ItemNodeResultCompletedEventArgs)

    ''' <summary>
    ''' Handler for cell node completions.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub CellNodeEventHandler(ByVal sender As Object, ByVal e As CellNodeResultCompletedEventArgs)

    ''' <summary>
    ''' Handler for header node completions.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub HeaderNodeEventHandler(ByVal sender As Object, ByVal e As HeaderNodeResultCompletedEventArgs)

    ''' <summary>
    ''' Handler for list node completions.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ListNodeEventHandler(ByVal sender As Object, ByVal e As ListNodeResultCompletedEventArgs)

    ''' <summary>
    ''' Handler for table node completions.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub TableNodeEventHandler(ByVal sender As Object, ByVal e As TableNodeResultCompletedEventArgs)

End Namespace

Namespace FormsSoapProxies

    ''' <summary>
    ''' Handler shape whose e is an XmlNodeCompletedEventArgs.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub CountResultEventHandler(ByVal sender As Object, ByVal e As XmlNodeCompletedEventArgs)

    ''' <summary>
    ''' Handler shape whose e is an XmlNodeResultCompletedEventArgs.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub TotalResultEventHandler(ByVal sender As Object, ByVal e As XmlNodeResultCompletedEventArgs)

End Namespace

Namespace ServiceResults

    ''' <summary>
    ''' Takes the base AsyncCompletedEventArgs, so handlers of this type get only Error, Cancelled
    ''' and UserState, with no Result. It is used for calls that return no value.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub BaseCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' Handler for NodeResultCompletedEventArgs; reading e.Result can throw, as described on that
    ''' class.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub NodeResultEventHandler(ByVal sender As Object, ByVal e As NodeResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub FragmentResultEventHandler(ByVal sender As Object, ByVal e As FragmentResultCompletedEventArgs)

    ''' <summary>
    ''' Handler shape whose e is a StringResultTwoCompletedEventArgs.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ChildResultEventHandler(ByVal sender As Object, ByVal e As StringResultTwoCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub TokenResultEventHandler(ByVal sender As Object, ByVal e As TokenResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub MessageResultEventHandler(ByVal sender As Object, ByVal e As MessageResultCompletedEventArgs)

    ''' <summary>
    ''' Handler for the Guid-returning identifier wrapper.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub IdentifierResultEventHandler(ByVal sender As Object, ByVal e As IdentifierResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub CodeResultEventHandler(ByVal sender As Object, ByVal e As CodeResultCompletedEventArgs)

    ''' <summary>
    ''' Handler shape whose e is a StringResultOneCompletedEventArgs.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub BatchResultEventHandler(ByVal sender As Object, ByVal e As StringResultOneCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub KeyResultEventHandler(ByVal sender As Object, ByVal e As KeyResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ValueResultEventHandler(ByVal sender As Object, ByVal e As ValueResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub UrlResultEventHandler(ByVal sender As Object, ByVal e As UrlResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub DescriptionResultEventHandler(ByVal sender As Object, ByVal e As DescriptionResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub NameResultEventHandler(ByVal sender As Object, ByVal e As NameResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ElementResultEventHandler(ByVal sender As Object, ByVal e As ElementResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub AttributeResultEventHandler(ByVal sender As Object, ByVal e As AttributeResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub TextResultEventHandler(ByVal sender As Object, ByVal e As TextResultCompletedEventArgs)

    ''' <summary>
    ''' Has the same signature as BaseCompletedEventHandler but is a separate delegate type. One
    ''' method can be bound to either, but an instance of one cannot be assigned to a variable of
    ''' the other.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub CompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub LabelResultEventHandler(ByVal sender As Object, ByVal e As LabelResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ContentResultEventHandler(ByVal sender As Object, ByVal e As ContentResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub PathResultEventHandler(ByVal sender As Object, ByVal e As PathResultCompletedEventArgs)

    ''' <summary>
    ''' Handler shape whose e is a StringResultFourCompletedEventArgs.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ParentResultEventHandler(ByVal sender As Object, ByVal e As StringResultFourCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SummaryResultEventHandler(ByVal sender As Object, ByVal e As SummaryResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub TitleResultEventHandler(ByVal sender As Object, ByVal e As TitleResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ReasonResultEventHandler(ByVal sender As Object, ByVal e As ReasonResultCompletedEventArgs)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GuidResultEventHandler(ByVal sender As Object, ByVal e As GuidResultCompletedEventArgs)

    ''' <summary>
    ''' Handler shape whose e is a StringResultThreeCompletedEventArgs.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SiblingResultEventHandler(ByVal sender As Object, ByVal e As StringResultThreeCompletedEventArgs)

    ''' <summary>
    ''' A third delegate with the base-args signature. Like the other two, it carries no typed
    ''' Result, and its instances are not interchangeable with theirs.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub CompletedNotifyEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

End Namespace
