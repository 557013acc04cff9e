namespace Pelvera.XPlica.Exporting.ListManagement
{
    using System.CodeDom.Compiler;

    [GeneratedCode("System.Web.Services", "4.7.2053.0")]
    public delegate void CreateContentTypeCompletedEventHandler(object sender, CreateContentTypeCompletedEventArgs e);
}
