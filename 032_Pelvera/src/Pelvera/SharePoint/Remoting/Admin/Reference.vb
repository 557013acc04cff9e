' Declares the completion delegates for asynchronous calls to the admin web service. GetLanguages
' and CreateSite handlers receive typed event arguments that carry a result. DeleteSite and
' RefreshConfigCache handlers get the plain AsyncCompletedEventArgs, which holds only the error,
' the cancelled flag and the user state.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.Admin
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub GetLanguagesCompletedEventHandler(ByVal sender As Object, ByVal e As GetLanguagesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub CreateSiteCompletedEventHandler(ByVal sender As Object, ByVal e As CreateSiteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub DeleteSiteCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub RefreshConfigCacheCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
End Namespace
