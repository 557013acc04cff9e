// The list, column, content-type, view and web operations that the 2010 client calls on this service and that only
// the 2007 service (036, Pelvera.XPlica.Services) holds: each one runs the 2007 service's operation in this request.
using System.Collections.Generic;
using System.Web.Services;
using System.Web.Services.Protocols;
using Services2007 = Pelvera.XPlica.Services.SPMetadataUpdaterService;

namespace Pelvera.XPlica.Services14
{
    public partial class SPMetadataUpdaterService
    {
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public string CreateList(string listname, Services2007.ListCreationDetails listDetails, out string errorMessage) { return new Services2007().CreateList(listname, listDetails, out errorMessage); }

        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public string CreateWeb(string targetWebId, Services2007.SiteCreationDetails details, out string errorMessage) { return new Services2007().CreateWeb(targetWebId, details, out errorMessage); }

        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public List<string> CreateListColumn(List<Services2007.ColumnDetails> fieldDetails, string listName) { return new Services2007().CreateListColumn(fieldDetails, listName); }

        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public List<string> CreateSiteColumn(List<Services2007.ColumnDetails> fieldDetails) { return new Services2007().CreateSiteColumn(fieldDetails); }

        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public List<string> AssociateSiteColumns(List<string> siteColumns, string webID, string listName) { return new Services2007().AssociateSiteColumns(siteColumns, webID, listName); }

        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public List<string> AssociateContentTypes(List<string> contentTypeNames, string listName) { return new Services2007().AssociateContentTypes(contentTypeNames, listName); }

        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public List<string> CreateContentTypes(List<Services2007.ContentTypeDetails> details) { return new Services2007().CreateContentTypes(details); }

        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public List<Services2007.ContentTypeDetails> GetContentTypes(out List<string> errorMessage) { return new Services2007().GetContentTypes(out errorMessage); }

        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public string AddView(string listUrl, ViewDetails viewDetails) { return new Services2007().AddView(listUrl, To2007(viewDetails)); }

        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public void UpdateView(string listUrl, ViewDetails viewDetails) { new Services2007().UpdateView(listUrl, To2007(viewDetails)); }

        private static Pelvera.XPlica.Services.ViewDetails To2007(ViewDetails v)
        {
            return v == null ? null : new Pelvera.XPlica.Services.ViewDetails
            {
                ViewFields = v.ViewFields, Title = v.Title, ContentTypeID = v.ContentTypeID, ViewData = v.ViewData, ViewQuery = v.ViewQuery,
                ViewType = v.ViewType, RowLimit = v.RowLimit, Paged = v.Paged, DefaultView = v.DefaultView, Scope = v.Scope,
                PersonalView = v.PersonalView, MobileView = v.MobileView, MobileDefaultView = v.MobileDefaultView
            };
        }
    }
}
