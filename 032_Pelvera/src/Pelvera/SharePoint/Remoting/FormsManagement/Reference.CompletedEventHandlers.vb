Option Strict On
Option Explicit On


Namespace Pelvera.SharePoint.Remoting.FormsManagement
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetFormCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetFormCollectionCompletedEventArgs)
        
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetFormCompletedEventHandler(ByVal sender As Object, ByVal e As GetFormCompletedEventArgs)
        
End Namespace
