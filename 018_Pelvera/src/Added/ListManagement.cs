// The migrator's client of the lists SOAP service and its list/field wrappers (missing from the first commit). The proxy is
// the remoting layer's generated Lists client under the name this engine uses; SharePointList and ListField read the
// list schema that the service's GetList answers with.
using System;
using System.Collections.Generic;
using System.Xml;

namespace Pelvera.XPlica.Exporting.ListManagement
{
    public class Lists : Pelvera.SharePoint.Remoting.ListManagement.Lists
    {
    }

    /// <summary>The site that holds a list.</summary>
    public class SharePointSite
    {
        private readonly string url;

        public SharePointSite(string url)
        {
            this.url = url;
        }

        public string GetUrl()
        {
            return url;
        }
    }

    /// <summary>A list or library, read from its schema (the List element of GetList).</summary>
    public class SharePointList
    {
        private readonly XmlElement schema;
        private readonly string siteUrl;

        public SharePointList(string siteUrl, XmlElement listSchema)
        {
            this.siteUrl = siteUrl.TrimEnd('/');
            schema = listSchema;
        }

        private string Attribute(string name)
        {
            return schema.GetAttribute(name);
        }

        public SharePointSite GetSite()
        {
            return new SharePointSite(siteUrl);
        }

        public string GetUrl()
        {
            string rootFolder = Attribute("RootFolder");
            if (rootFolder.Length == 0)
            {
                return siteUrl + "/" + Attribute("Title");
            }
            // RootFolder is server-relative; the site URL's own path is part of it.
            Uri site = new Uri(siteUrl + "/");
            return site.GetLeftPart(UriPartial.Authority) + "/" + rootFolder.TrimStart('/');
        }

        public string GetTitle()
        {
            return Attribute("Title");
        }

        public Guid GetId()
        {
            return new Guid(Attribute("ID"));
        }

        public int GetVersion()
        {
            int version;
            return int.TryParse(Attribute("Version"), out version) ? version : 0;
        }

        public string GetListType()
        {
            return Attribute("ServerTemplate");
        }

        public string GetBaseType()
        {
            return Attribute("BaseType");
        }

        public string GetTemplate()
        {
            return Attribute("ServerTemplate");
        }

        public List<ListField> GetFields()
        {
            List<ListField> fields = new List<ListField>();
            foreach (XmlNode node in schema.GetElementsByTagName("Field"))
            {
                fields.Add(new ListField((XmlElement)node));
            }
            return fields;
        }

        public List<ListContentType> GetContentTypes()
        {
            List<ListContentType> contentTypes = new List<ListContentType>();
            foreach (XmlNode node in schema.GetElementsByTagName("ContentType"))
            {
                contentTypes.Add(new ListContentType(((XmlElement)node).GetAttribute("Name")));
            }
            return contentTypes;
        }
    }

    /// <summary>A content type of a list.</summary>
    public class ListContentType
    {
        public ListContentType(string name)
        {
            Name = name;
        }

        public string Name { get; }
    }

    /// <summary>A field of a list, read from its Field element.</summary>
    public class ListField
    {
        private readonly XmlElement schema;

        public ListField(XmlElement fieldSchema)
        {
            schema = fieldSchema;
        }

        public XmlElement GetSchemaXml()
        {
            return schema;
        }

        public string GetInternalName()
        {
            return schema.GetAttribute("Name");
        }

        public string GetDisplayName()
        {
            return schema.GetAttribute("DisplayName");
        }

        public string GetFieldType()
        {
            return schema.GetAttribute("Type");
        }

        public bool IsRequired()
        {
            return string.Equals(schema.GetAttribute("Required"), "TRUE", StringComparison.OrdinalIgnoreCase);
        }

        public bool IsChoiceField()
        {
            string type = GetFieldType();
            return type == "Choice" || type == "MultiChoice";
        }

        public bool IsCustomField()
        {
            return !string.Equals(schema.GetAttribute("FromBaseType"), "TRUE", StringComparison.OrdinalIgnoreCase);
        }
    }
}
