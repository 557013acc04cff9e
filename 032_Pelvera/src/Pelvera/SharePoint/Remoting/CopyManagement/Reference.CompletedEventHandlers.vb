Option Strict On
Option Explicit On


Namespace Pelvera.SharePoint.Remoting.CopyManagement

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")> _
    Public Delegate Sub CopyIntoItemsCompletedEventHandler(ByVal sender As Object, ByVal e As CopyIntoItemsCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")> _
    Public Delegate Sub GetItemCompletedEventHandler(ByVal sender As Object, ByVal e As GetItemCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")> _
    Public Delegate Sub CopyIntoItemsLocalCompletedEventHandler(ByVal sender As Object, ByVal e As CopyIntoItemsLocalCompletedEventArgs)

End Namespace
