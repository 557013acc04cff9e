using System.CodeDom.Compiler;

namespace Pelvera.SharePoint.Core.SiteDataManagement
{
    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void EnumerateFolderCompletedEventHandler(object sender, EnumerateFolderCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetAttachmentsCompletedEventHandler(object sender, GetAttachmentsCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetChangesCompletedEventHandler(object sender, GetChangesCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetChangesExCompletedEventHandler(object sender, GetChangesExCompletedEventArgs e);
}
