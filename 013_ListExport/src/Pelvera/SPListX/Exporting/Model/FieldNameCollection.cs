using System.Xml.Serialization;



namespace Pelvera.SPListX.Exporting.Model

{
    /// <summary>
    /// The default constructor is required by XmlSerializer; it leaves both fields empty rather
    /// than null.
    /// </summary>
    [XmlTypeAttribute("FieldNameCollection", Namespace = "http://schemas.pelvera.com/SPListX2007/fieldnamecollection/")]

    public class FieldNameCollection

    {

        [XmlAttributeAttribute]

        public string DisplayName = "";



        [XmlAttributeAttribute]

        public string FieldType = "";



        public FieldNameCollection()

        {

            DisplayName = "";

            FieldType = "";

        }



        /// <summary>
        /// Stores the arguments as given, so null can be passed in here.
        /// </summary>
        public FieldNameCollection(string displayName,string fieldTypes)

        {

            DisplayName = displayName;

            FieldType = fieldTypes;

        }

    }

}
