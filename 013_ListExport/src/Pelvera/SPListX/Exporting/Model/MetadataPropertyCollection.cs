using System.Xml.Serialization;







namespace Pelvera.SPListX.Exporting.Model

{
    /// <summary>
    /// Has the same shape as FieldNameCollection but its own type name and namespace, so the two
    /// are written to XML differently.
    /// </summary>
    [XmlTypeAttribute("MetadataPropertyCollection", Namespace = "http://schemas.pelvera.com/SPListX2007/metadatapropertycollection/")]

    public class MetadataPropertyCollection

    {

        [XmlAttributeAttribute]

        public string DisplayName = "";



        [XmlAttributeAttribute]

        public string FieldType = "";

        /// <summary>
        /// Needed by XmlSerializer; sets both fields to empty.
        /// </summary>
        public MetadataPropertyCollection()

        {

            DisplayName = "";

            FieldType = "";

        }



        public MetadataPropertyCollection(string displayName, string fieldType)

        {

            DisplayName = displayName;

            FieldType = fieldType;

        }

    }

}
