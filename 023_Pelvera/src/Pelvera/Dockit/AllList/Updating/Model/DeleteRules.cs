/*
 * Pairs a display rule text with an internal rule text, plus one optional MetadataSubRules child
 * element. The parameterless constructor, which XmlSerializer needs, leaves SubRules null, and
 * neither constructor sets it.
 */
using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "DeleteMetadataRule",
             Namespace = "http://schemas.docs.example/DocKIT2010/rule/")]
    public class DeleteRules
    {
        [XmlElement]
        public MetadataSubRules SubRules;

        [XmlAttribute]
        public string DisplayRule = "";

        [XmlAttribute]
        public string InternalRule = "";

        public DeleteRules()
        {
            this.DisplayRule = "";
            this.InternalRule = "";
        }

        public DeleteRules(string drule, string irule)
        {
            this.DisplayRule = drule;
            this.InternalRule = irule;
        }
    }
}
