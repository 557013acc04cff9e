/*
 * Caches one list view read from an XML description. The constructor clones the navigator and
 * eagerly reads title, ID and server-relative URL, while the default flag, type, view XML and
 * query are looked up from the clone on each access, where EnsureAvailability turns a missing node
 * into ArgumentNullException.
 */
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core.Extensions;
using System.Xml.XPath;

namespace Pelvera.SharePoint.Core
{
    public class SPViewCache
    {
        public string Title { get; private set; }

        public string ID { get; private set; }

        public string ServerRelativeUrl { get; private set; }

        public SPListCache ParentList { get; private set; }

        public SPWebCache ParentWeb { get; private set; }

        public XPathNavigator _navigator { get; private set; }
        internal SPViewCache(SPListCache parentList, XPathNavigator navigator)
        {
            // The clone keeps its own position, so later moves of the caller's navigator do not
            // change what the lazy properties read.
            _navigator = navigator.Clone();
            ParentList = parentList;
            ParentWeb = parentList.ParentWeb;
            // SelectSingleNode returns null when the node is absent, so a missing title, ID or URL
            // makes the constructor throw NullReferenceException.
            this.Title = navigator.SelectSingleNode("title", SPClaimsContext.DefaultNamespaces).Value;
            this.ID = navigator.SelectSingleNode("iD", SPClaimsContext.DefaultNamespaces).Value;
            this.ServerRelativeUrl = navigator.SelectSingleNode("url", SPClaimsContext.DefaultNamespaces).Value;
        }

        public bool IsDefaultView
        {
            get
            {
                // ValueAsBoolean throws FormatException when the text is not an xs:boolean value
                // such as true or 1.
                return _navigator.SelectSingleNode("defaultViewAttribute", SPClaimsContext.DefaultNamespaces).EnsureAvailability("defaultView").ValueAsBoolean;
            }
        }
        public string ViewType
        {
            get
            {
                return _navigator.SelectSingleNode("type", SPClaimsContext.DefaultNamespaces).EnsureAvailability("defaultViewAttribute").Value;
            }
        }

        public string ListViewXml
        {
            get
            {
                return _navigator.SelectSingleNode("listViewXml", SPClaimsContext.DefaultNamespaces).EnsureAvailability("defaultViewAttribute").Value;
            }
        }

        public string ViewQuery
        {
            get
            {
                return _navigator.SelectSingleNode("viewQuery", SPClaimsContext.DefaultNamespaces).EnsureAvailability("viewQueryAttribute").Value;
            }
        }
    }
}
