using System.Xml.Serialization;





namespace Pelvera.SPListX.Exporting.Model

{
    /// <summary>
    /// Defaults to off, so an empty ItemFilterQuery has no effect until ApplyExportCondition is
    /// set.
    /// </summary>
    [XmlTypeAttribute("ItemRuleSettings", Namespace = "http://schemas.pelvera.com/SPListX2007/metadatarulesettings/")]

    public class ItemRuleSettings

    {

        [XmlAttributeAttribute]

        public bool ApplyExportCondition = false;



        [XmlAttributeAttribute]

        public bool ExportIfRuleSatisfied = false;



        [XmlAttributeAttribute]

        public string ItemFilterQuery = string.Empty;

    }

}
