namespace Pelvera.XPlica.Exporting.WebManagement
{
    using System.CodeDom.Compiler;

    [GeneratedCode("System.Web.Services", "4.7.2053.0")]
    public delegate void GetWebCollectionCompletedEventHandler(object sender, GetWebCollectionCompletedEventArgs e);
}
