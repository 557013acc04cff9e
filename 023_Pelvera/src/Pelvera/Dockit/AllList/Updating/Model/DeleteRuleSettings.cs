/*
 * Two flags saved as XML attributes, both false by default, with the same layout as
 * MetadataRuleSettings but under their own XML type name and namespace.
 */
using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "DeleteRuleSettings",
           Namespace = "http://schemas.docs.example/DocKIT2010/deleterulesettings/")]
    public class DeleteRuleSettings
    {
        [XmlAttribute]
        public bool ApplyImportCondition = false;

        [XmlAttribute]
        public bool ImportIfRuleSatisfied = false;
    }
}
