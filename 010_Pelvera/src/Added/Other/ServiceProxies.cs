// The importer's web service proxies under its own namespaces (BdcFields: SharePointItem, SiteContext,
// RemoteDocument), missing from the first commit: the Lists SOAP proxy is 032's, and the importer's list management
// service (DocKITListManagement12/14) is the same service the migrator library (018) calls as
// XPlicaListManagement12/14, so its data types are 018's.
namespace Pelvera.Dockit.Importing.ListManagement
{
    public class Lists : Pelvera.SharePoint.Remoting.ListManagement.Lists
    {
    }
}

namespace Pelvera.Dockit.Importing.DocKITListManagement12
{
    public class SPGlobalAudience : Pelvera.XPlica.Exporting.XPlicaListManagement12.SPGlobalAudience
    {
    }
}

namespace Pelvera.Dockit.Importing.DocKITListManagement14
{
    public class TermDetails : Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails
    {
    }
}
