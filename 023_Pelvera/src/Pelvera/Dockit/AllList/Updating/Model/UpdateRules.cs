/*
 * Has the same shape as DeleteRules but is written as the MetadataRule XML type in the same rule
 * namespace. The parameterless constructor leaves SubRules null, so code that reads it must allow
 * for a missing sub-rule.
 */
using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "MetadataRule",
             Namespace = "http://schemas.docs.example/DocKIT2010/rule/")]
    public class UpdateRules
    {
        [XmlElement]
        public MetadataSubRules SubRules;

        [XmlAttribute]
        public string DisplayRule = "";

        [XmlAttribute]
        public string InternalRule = "";

        public UpdateRules()
        {
            this.DisplayRule = "";
            this.InternalRule = "";
        }

        public UpdateRules(string drule, string irule)
        {
            this.DisplayRule = drule;
            this.InternalRule = irule;
        }
    }
}
