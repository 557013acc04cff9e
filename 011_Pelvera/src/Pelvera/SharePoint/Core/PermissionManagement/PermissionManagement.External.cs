using System.CodeDom.Compiler;
using System.ComponentModel;

namespace Pelvera.SharePoint.Core.PermissionManagement
{
    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void AddPermissionCollectionCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void AddPermissionCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetPermissionCollectionCompletedEventHandler(object sender, GetPermissionCollectionCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void RemovePermissionCollectionCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void RemovePermissionCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void UpdatePermissionCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
}
