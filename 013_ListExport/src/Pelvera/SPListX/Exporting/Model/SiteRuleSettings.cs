/*
 * Carries three XML-attribute settings for a site filter: whether to apply a condition, the filter
 * query text, and whether to export when the rule holds; they default to off and empty.
 */
using System.Xml.Serialization;

namespace Pelvera.SPListX.Exporting.Model
{
    [XmlType("SiteRuleSettings", Namespace = "http://schemas.pelvera.com/SPListX2007/metadatarulesettings/")]
    public class SiteRuleSettings
    {
        [XmlAttribute]
        public bool ApplyExportCondition = false;

        [XmlAttribute]
        public string SiteFilterQuery = string.Empty;

        [XmlAttribute]
        public bool ExportIfRuleSatisfied = false;

        public SiteRuleSettings() { }
    }
}
