namespace Pelvera.XPlica.Exporting.ListManagement
{
    using System.CodeDom.Compiler;
    using System.ComponentModel;

    [GeneratedCode("System.Web.Services", "4.7.2053.0")]
    public delegate void DeleteListCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
}
