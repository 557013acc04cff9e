/*
 * Has the same two false-by-default flags as DeleteRuleSettings, serialized under a separate XML
 * type name and namespace so that each keeps its own element.
 */
using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "MetadataRuleSettings",
           Namespace = "http://schemas.docs.example/DocKIT2010/metadatarulesettings/")]
    public class MetadataRuleSettings
    {
        [XmlAttribute]
        public bool ApplyImportCondition = false;

        [XmlAttribute]
        public bool ImportIfRuleSatisfied = false;
    }
}
