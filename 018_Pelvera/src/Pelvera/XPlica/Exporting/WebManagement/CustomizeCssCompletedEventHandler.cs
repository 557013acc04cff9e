namespace Pelvera.XPlica.Exporting.WebManagement
{
    using System.CodeDom.Compiler;
    using System.ComponentModel;

    [GeneratedCode("System.Web.Services", "4.7.2053.0")]
    public delegate void CustomizeCssCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
}
