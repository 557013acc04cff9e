namespace Pelvera.XPlica.Exporting.UserGroupManagement
{
    using System.CodeDom.Compiler;

    [GeneratedCode("System.Web.Services", "4.7.2053.0")]
    public delegate void GetAllUserCollectionFromWebCompletedEventHandler(object sender, GetAllUserCollectionFromWebCompletedEventArgs e);
}
