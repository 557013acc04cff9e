// The rest of BdcFields' LibraryInfo (a library of a site, SiteContext.Lists; missing from the first commit), written
// from its callers (SiteContext.FindList, SharePointItem.UpdateItem, BdcField, RemoteDocument, SharePointItem): the
// library's title, its root folder, its columns and how they take values, read from the site's Lists service
// (GetList of the library's name, as SiteContext.LoadLists reads the site's libraries).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Web.Services.Protocols;
using System.Xml;

namespace BdcFields
{
    public partial class LibraryInfo
    {
        /// <summary>How the values of the library's fill-in columns are taken (BdcField): the member values are the
        /// importer model's (Pelvera.Dockit.Importing.Model.FillInFieldAppendType).</summary>
        public enum FillInFieldAppendType
        {
            JustAddNewValues = Pelvera.Dockit.Importing.Model.FillInFieldAppendType.DoNotAddNewValues,
            AlwaysAddNewValues = Pelvera.Dockit.Importing.Model.FillInFieldAppendType.AlwaysAddNewValues,
            UseSharePointDefault = Pelvera.Dockit.Importing.Model.FillInFieldAppendType.UseSharePointDefault
        }

        /// <summary>The most terms a lookup of a label returns (as the importer's target library gives it,
        /// Pelvera.SharePoint.Lists.List.GetTermResultCollectionSize).</summary>
        private const int TermResultCollectionSize = 100;

        private XmlElement listElement;
        private List<BdcField> fields;
        private FillInFieldAppendType appendType = FillInFieldAppendType.UseSharePointDefault;

        /// <summary>How the library's fill-in columns take new values; by default each column's own setting.</summary>
        internal FillInFieldAppendType FillInAppendType
        {
            get { return appendType; }
            set { appendType = value; }
        }

        /// <summary>The most terms a lookup of a label returns.</summary>
        internal int TermLimit
        {
            get { return TermResultCollectionSize; }
        }

        /// <summary>The library's title.</summary>
        internal string ListTitle
        {
            get { return ListAttribute("Title"); }
        }

        /// <summary>The library's root folder; null when the library can't be read.</summary>
        internal SharePointItem RootFolder
        {
            get
            {
                string rootFolder = ListAttribute("RootFolder");
                if (rootFolder.Length == 0)
                {
                    return null;
                }
                string webPath = new Uri(site.SiteUrl).AbsolutePath.TrimEnd('/');
                if (rootFolder.StartsWith(webPath + "/", StringComparison.OrdinalIgnoreCase))
                {
                    rootFolder = rootFolder.Substring(webPath.Length);
                }
                return site.OpenList(rootFolder.TrimStart('/'));
            }
        }

        /// <summary>The library's columns.</summary>
        internal ReadOnlyCollection<BdcField> ListColumns
        {
            get
            {
                if (fields == null)
                {
                    fields = new List<BdcField>();
                    XmlElement list = ListElement();
                    if (list != null)
                    {
                        foreach (XmlNode node in list.ChildNodes)
                        {
                            if (node is XmlElement && node.LocalName == "Fields")
                            {
                                foreach (XmlNode column in node.ChildNodes)
                                {
                                    XmlElement fieldElement = column as XmlElement;
                                    if (fieldElement != null)
                                    {
                                        fields.Add(new BdcField(this, fieldElement, fieldElement));
                                    }
                                }
                            }
                        }
                    }
                }
                return fields.AsReadOnly();
            }
        }

        private string ListAttribute(string name)
        {
            XmlElement list = ListElement();
            return list == null ? string.Empty : list.GetAttribute(name);
        }

        /// <summary>The library's schema from the site's Lists service, read once; null when the request fails.</summary>
        private XmlElement ListElement()
        {
            if (listElement == null)
            {
                Pelvera.Dockit.Importing.ListManagement.Lists listService = null;
                try
                {
                    listService = new Pelvera.Dockit.Importing.ListManagement.Lists();
                    listService.Url = string.Concat(site.SiteUrl, Resources.ResourceStrings.arm());
                    listService.Credentials = site.Credentials;
                    site.Authenticator.ApplyAuthToSoapClient(listService);
                    listElement = (XmlElement)listService.GetList(url);
                }
                catch (Exception ex)
                {
                    Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.bkl(), Resources.ResourceStrings.bmq(), ex.Message);
                }
                finally
                {
                    if (listService != null)
                    {
                        listService.Dispose();
                    }
                }
            }
            return listElement;
        }
    }
}
