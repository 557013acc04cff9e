' Defines three event-argument classes, one for each asynchronous XML web call completion. Each
' one keeps the call's results array and exposes its first element as an XmlNode. Error,
' cancellation and user state are handled by AsyncCompletedEventArgs.
Namespace WebServiceResults

<System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
Public Class XmlCallCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' The array is stored as given, and only element 0 is ever read.
    ''' </summary>
    Private results() As Object

    ''' <summary>
    ''' The constructor is Friend, so only code in this assembly can create these arguments.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' This throws a TargetInvocationException wrapping Error if the call failed, or an
            ' InvalidOperationException if it was cancelled. Result is therefore usable only after
            ' success.
            Me.RaiseExceptionIfNecessary()
            ' The cast fails if element 0 is not an XmlNode. A Nothing element is returned as
            ' Nothing.
            Return CType(Me.results(0), System.Xml.XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Follows the same pattern as XmlCallCompletedEventArgs, for the query call.
''' </summary>
<System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
Public Class XmlQueryCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), System.Xml.XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Follows the same pattern as XmlCallCompletedEventArgs, for the fetch call.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class XmlFetchCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), System.Xml.XmlNode)
        End Get
    End Property
End Class

End Namespace
