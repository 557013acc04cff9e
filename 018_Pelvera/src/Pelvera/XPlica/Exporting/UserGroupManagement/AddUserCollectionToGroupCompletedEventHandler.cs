namespace Pelvera.XPlica.Exporting.UserGroupManagement
{
    using System.CodeDom.Compiler;
    using System.ComponentModel;

    [GeneratedCode("System.Web.Services", "4.7.2053.0")]
    public delegate void AddUserCollectionToGroupCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
}
