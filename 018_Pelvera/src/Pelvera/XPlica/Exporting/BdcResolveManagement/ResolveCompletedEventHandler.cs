namespace Pelvera.XPlica.Exporting.BdcResolveManagement
{
    using System.CodeDom.Compiler;

    [GeneratedCode("System.Web.Services", "4.7.2053.0")]
    public delegate void ResolveCompletedEventHandler(object sender, ResolveCompletedEventArgs e);
}
