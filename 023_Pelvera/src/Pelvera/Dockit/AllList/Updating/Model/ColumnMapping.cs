using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType("ColumnMapping", Namespace = "http://schemas.example/Dockit2010/ColumnMapping/")]
    public class ColumnMapping
    {
        [XmlAttribute]
        public string Type = string.Empty;

        [XmlAttribute]
        public string Source = string.Empty;

        [XmlAttribute]
        public string Target = string.Empty;

        [XmlAttribute]
        public string Default = string.Empty;

        public ColumnMapping()
        {
        }

        public ColumnMapping(string type, string source, string target, string Default)
        {
            this.Type = type;
            this.Source = source;
            this.Target = target;
            this.Default = Default;
        }
    }
}
