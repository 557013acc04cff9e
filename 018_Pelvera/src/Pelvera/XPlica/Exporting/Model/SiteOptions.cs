using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{
    /// <summary>
    /// Attribute names follow the field names exactly, for example "ImportAllSitesAndSites", so
    /// renaming a field changes the XML. ImportAllSitesAndSites, ImportList and ActivateFeature
    /// default to true; all other options default to false.
    /// </summary>
    [XmlTypeAttribute(Namespace = "http://schemas.vendor.example/xplica2010/siteoptions/", TypeName = "SiteOptions")]
    public class SiteOptions
    {
        /// <summary>
        /// Import Top Level Site Only
        /// </summary>
        [XmlAttribute]
        public bool ImportTopLevelSiteOnly;

        /// <summary>
        ///Import All Sites and Lists
        /// </summary>
        [XmlAttribute]
        public bool ImportAllSitesAndSites = true;

        /// <summary>
        /// Import List
        /// </summary>
        [XmlAttribute]
        public bool ImportList = true;

        /// <summary>
        /// Activate Feature
        /// </summary>
        [XmlAttribute]
        public bool ActivateFeature = true;

        /// <summary>
        /// Create Top Level Site As Collection
        /// </summary>
        [XmlAttribute]
        public bool CreateTopLevelSite;

        /// <summary>
        /// Replace Available Site
        /// </summary>
        [XmlAttribute]
        public bool ReplaceAvailableSite;

        /// <summary>
        /// Replace Available List
        /// </summary>
        [XmlAttribute]
        public bool ReplaceAvailableList;

        /// <summary>
        /// Create As Site Collection
        /// </summary>
        [XmlAttribute]
        public bool CreateAsSiteCollection;
    }
}
