namespace Pelvera.XPlica.Exporting.ListManagement
{
    using System.CodeDom.Compiler;

    [GeneratedCode("System.Web.Services", "4.7.2053.0")]
    public delegate void GetListCollectionCompletedEventHandler(object sender, GetListCollectionCompletedEventArgs e);
}
