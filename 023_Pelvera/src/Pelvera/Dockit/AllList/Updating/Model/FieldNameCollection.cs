/*
 * Pairs a column display name with its field type as two XML attributes. XmlSerializer uses the
 * parameterless constructor. The two-argument one stores its arguments directly, so a null
 * argument leaves that field null rather than empty, and a null field is left out of the saved
 * XML.
 */
using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "FieldNameCollection",
             Namespace = "http://schemas.docs.example/DocKIT2010/fieldnamecollection/")]
    public class FieldNameCollection
    {
        [XmlAttribute]
        public string DisplayName = "";

        [XmlAttribute]
        public string FieldType = "";

        public FieldNameCollection()
        {
            this.DisplayName = "";
            this.FieldType = "";
        }

        public FieldNameCollection(string displayname, string fieldtype)
        {
            this.DisplayName = displayname;
            this.FieldType = fieldtype;
        }
    }
}
