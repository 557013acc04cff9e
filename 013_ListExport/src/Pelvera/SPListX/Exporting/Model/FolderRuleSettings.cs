using System.Xml.Serialization;





namespace Pelvera.SPListX.Exporting.Model

{
    /// <summary>
    /// Shares its namespace with the item and list rule types; the type names alone tell them
    /// apart.
    /// </summary>
    [XmlTypeAttribute("FolderRuleSettings", Namespace = "http://schemas.pelvera.com/SPListX2007/metadatarulesettings/")]

    public class FolderRuleSettings

    {

        [XmlAttributeAttribute]

        public bool ApplyExportCondition = false;



        [XmlAttributeAttribute]

        public bool ExportIfRuleSatisfied = false;



        [XmlAttributeAttribute]

        public string FolderFilterQuery = string.Empty;

    }

}
