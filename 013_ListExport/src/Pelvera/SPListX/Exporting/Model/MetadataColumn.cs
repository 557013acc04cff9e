/*
 * Describes one column as a name and a type, both serialized as XML attributes. The second
 * constructor takes them from a ColumnDefinition through BYp5WZ and GetFieldTypeName, the same
 * calls WriteRows uses for each exported field.
 */
namespace Pelvera.SPListX.Exporting.Model
{
    using System;
    using System.Xml.Serialization;

    [Serializable]
    [XmlType("MetadataColumn", Namespace = "http://schemas.pelvera.com/SPListX/ViewColumn")]
    public class MetadataColumn
    {
        [XmlAttribute]
        public string Name = "";

        [XmlAttribute]
        public string Type = "";

        public MetadataColumn()
        {
            this.Name = "";
            this.Type = "";
        }

        public MetadataColumn(RemoteSiteModel.ColumnDefinition column)
        {
            this.Name = "";
            this.Type = "";

            this.Name = column.BYp5WZ();
            this.Type = column.GetFieldTypeName();
        }
    }
}
