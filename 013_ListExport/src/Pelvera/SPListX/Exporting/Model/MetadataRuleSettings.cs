using System.Xml.Serialization;





namespace Pelvera.SPListX.Exporting.Model

{
    /// <summary>
    /// Defaults to off, so an empty ListFilterQuery has no effect until ApplyExportCondition is
    /// set.
    /// </summary>
    [XmlTypeAttribute("MetadataRuleSettings", Namespace = "http://schemas.pelvera.com/SPListX2007/metadatarulesettings/")]

    public class MetadataRuleSettings

    {

        [XmlAttributeAttribute]

        public bool ApplyExportCondition = false;



        [XmlAttributeAttribute]

        public bool ExportIfRuleSatisfied = false;



        [XmlAttributeAttribute]

        public string ListFilterQuery = string.Empty;

    }

}
