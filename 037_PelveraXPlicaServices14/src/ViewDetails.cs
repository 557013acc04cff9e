/*
 * Carries a set of view settings as plain public fields with no logic of its own, so any checking
 * or use of the values happens in the code that fills or reads it.
 */
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Collections.Specialized;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Utilities;
using Microsoft.SharePoint.Workflow;
using Microsoft.SharePoint.Publishing;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint.Portal.WebControls;
using Microsoft.SharePoint.WebPartPages;
using Microsoft.SharePoint.Taxonomy;

namespace Pelvera.XPlica.Services14
{
    public class ViewDetails
    {
        /// <summary>
        /// Starts as null until a caller assigns a collection.
        /// </summary>
        public StringCollection ViewFields;
        public string Title;
        public string ContentTypeID;
        public string ViewData;
        public string ViewQuery;
        /// <summary>
        /// Unsigned, so it cannot hold a negative count, and it stays 0 unless set.
        /// </summary>
        public uint RowLimit;
        public bool Paged;
        public bool DefaultView;
        public bool Scope;
        public bool PersonalView;
        public bool MobileView;
        public bool MobileDefaultView;
        public string ViewType;
    }
}
