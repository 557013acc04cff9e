namespace Pelvera.XPlica.Exporting.UserGroupManagement
{
    using System.CodeDom.Compiler;
    using Pelvera.SharePoint.Remoting.UserGroupManagement;

    [GeneratedCode("System.Web.Services", "4.7.2053.0")]
    public delegate void GetRoleCollectionFromWebCompletedEventHandler(object sender, GetRoleCollectionFromWebCompletedEventArgs e);
}
