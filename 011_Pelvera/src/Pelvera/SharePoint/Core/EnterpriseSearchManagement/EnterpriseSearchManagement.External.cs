using System.CodeDom.Compiler;
using System.ComponentModel;

namespace Pelvera.SharePoint.Core.EnterpriseSearchManagement
{
    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetPortalSearchInfoCompletedEventHandler(object sender, GetPortalSearchInfoCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetQuerySuggestionsCompletedEventHandler(object sender, GetQuerySuggestionsCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetSearchMetadataCompletedEventHandler(object sender, GetSearchMetadataCompletedEventArgs e);

    public interface IHttpWebRequestConfiguration
    {
        bool IncludeFormsAuthAcceptedHeader { get; set; }
    }

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void QueryCompletedEventHandler(object sender, QueryCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void QueryExCompletedEventHandler(object sender, QueryExCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void RecordClickCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void RegistrationCompletedEventHandler(object sender, RegistrationCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void StatusCompletedEventHandler(object sender, StatusCompletedEventArgs e);
}
