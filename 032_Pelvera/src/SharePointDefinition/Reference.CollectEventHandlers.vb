' Declares completion delegates for the SharePointDefinition web service namespace. The argument
' types do not follow the delegate names: CollectEventHandler takes
' GetWebDefinitionCompletedEventArgs, NotifyEventHandler takes UpdateWebCompletedEventArgs, and so
' on. A handler must therefore be written against the argument type shown, not the delegate's
' name.
Imports System.ComponentModel

Namespace SharePointDefinition
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub CollectEventHandler(ByVal sender As Object, ByVal e As GetWebDefinitionCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub NotifyEventHandler(ByVal sender As Object, ByVal e As UpdateWebCompletedEventArgs)
    
    ''' <summary>
    ''' Uses the base AsyncCompletedEventArgs, so handlers see only Error, Cancelled and UserState
    ''' and receive no result value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub CollectCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub EndCollectEventHandler(ByVal sender As Object, ByVal e As HasUniqueAclCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub IgnoreEventHandler(ByVal sender As Object, ByVal e As UpdateListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub PrepareCollectEventHandler(ByVal sender As Object, ByVal e As CreateWebCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub OperationEventHandler(ByVal sender As Object, ByVal e As VerifyCompletedEventArgs)
    
End Namespace
