/*
 * Carries one view's name and metadata path as XML attributes and its available columns as
 * repeated MetadataColumn elements. The constructor sets both strings to empty and the list to a
 * new one, so a freshly built object holds no nulls.
 */
namespace Pelvera.SPListX.Exporting.Model
{
    using System;
    using System.Collections.Generic;
    using System.Xml.Serialization;

    [Serializable]
    [XmlType("ListViewInformation", Namespace = "http://schemas.pelvera.com/SPListX/Views/")]
    public class ListViewInformation
    {
        [XmlAttribute]
        public string ViewName = "";

        [XmlAttribute]
        public string MetadataPath = "";

        [XmlElement]
        public List<MetadataColumn> AvailableColumns = new List<MetadataColumn>();

        public ListViewInformation()
        {
            this.ViewName = "";
            this.MetadataPath = "";
            this.AvailableColumns = new List<MetadataColumn>();           
        }
    }
}
