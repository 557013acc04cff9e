/*
 * One column value for a file: column name, raw value, internal name and display value, all stored
 * as XML attributes. XmlSerializer builds it with the parameterless constructor and then fills in
 * whichever attributes are present.
 */
using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "FileMetadata",
         Namespace = "http://schemas.docs.example/DocKIT2010/rule/filemetadata")]
    public class FileMetadata
    {
        [XmlAttribute]
        public string ColumnName = "";

        [XmlAttribute]
        public string Value = "";

        [XmlAttribute]
        public string InternalName = "";

        [XmlAttribute]
        public string DisplayValue = "";

        public FileMetadata()
        {
            this.ColumnName = "";
            this.Value = "";
            this.InternalName = "";
            this.DisplayValue = "";
        }

        /// <summary>
        /// Arguments map in order to ColumnName, Value, InternalName and DisplayValue, so the raw
        /// value comes before the internal name.
        /// </summary>
        public FileMetadata(string colname, string val, string internalname, string display)
        {
            this.ColumnName = colname;
            this.Value = val;
            this.InternalName = internalname;
            this.DisplayValue = display;
        }
    }
}
