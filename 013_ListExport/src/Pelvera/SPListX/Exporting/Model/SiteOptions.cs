/*
 * Holds one enum choice of which webs an export covers, written as an XML attribute; the public
 * parameterless constructor lets XmlSerializer create it.
 */
using System.Xml.Serialization;

namespace Pelvera.SPListX.Exporting.Model
{
    [XmlType("SiteOptions", Namespace = "http://schemas.pelvera.com/SPListX/siteoptions/")]
    public class SiteOptions
    {
        /// <summary>
        /// Stays 0, ExportAllSites, when the attribute is absent.
        /// </summary>
        [XmlAttribute]
        public ExportSiteOption ExportSiteoption;
        public enum ExportSiteOption
        {
            ExportAllSites = 0,
            ExportTopSite = 1,
            ExportAllSubsites = 2,
            // The same members under the names that 014's SharePointListExporter uses.
            IncludeSelfWebAndItsDescendentWebs = ExportAllSites,
            IncludeOnlySelfWeb = ExportTopSite,
            ExcludeSelfWebAndIncludeOnlyItsDescendentWebs = ExportAllSubsites,
        }

        public SiteOptions() { }
    }
}
