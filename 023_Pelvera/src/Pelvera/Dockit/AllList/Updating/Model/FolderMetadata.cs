/*
 * Has the same four-string shape as FileMetadata, but is serialized under its own FolderMetadata
 * XML type and namespace, and its constructors take their arguments in the same order.
 */
using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "FolderMetadata",
         Namespace = "http://schemas.docs.example/DocKIT2010/foldermetadata/")]
    public class FolderMetadata
    {
        [XmlAttribute]
        public string ColumnName = "";

        [XmlAttribute]
        public string Value = "";

        [XmlAttribute]
        public string InternalName = "";

        [XmlAttribute]
        public string DisplayValue = "";

        public FolderMetadata()
        {
            this.ColumnName = "";
            this.Value = "";
            this.InternalName = "";
            this.DisplayValue = "";
        }

        public FolderMetadata(string colname, string val, string internalname, string display)
        {
            this.ColumnName = colname;
            this.Value = val;
            this.InternalName = internalname;
            this.DisplayValue = display;
        }
    }
}
