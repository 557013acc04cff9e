using System.Xml.Serialization;







namespace Pelvera.SPListX.Exporting.Model

{
    [XmlTypeAttribute("AlternateHeader", Namespace = "http://schemas.pelvera.com/SPListX2007/attachment/")]

    public class AlternateHeader

    {

        /// <summary>
        /// No initializer here, so only the constructors keep these fields from being null.
        /// </summary>
        [XmlAttributeAttribute]

        public string ColumnName;



        [XmlAttributeAttribute]

        public string AlternateName;



        /// <summary>
        /// Needed by XmlSerializer; sets both names to empty.
        /// </summary>
        public AlternateHeader()

        {

            AlternateName = "";

            ColumnName = "";

        }



        public AlternateHeader(string columnName, string alternateName)

        {

            ColumnName = columnName;

            AlternateName = alternateName;

        }

    }

}
