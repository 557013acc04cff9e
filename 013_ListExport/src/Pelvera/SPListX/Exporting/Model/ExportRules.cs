using System;

using System.Xml.Serialization;





namespace Pelvera.SPListX.Exporting.Model

{

    /// <summary>

    /// metadata rule details

    /// </summary>

    [XmlTypeAttribute("MetadataRule", Namespace = "http://schemas.pelvera.com/SPListX2007/rule/")]

    public class ExportRules

    {

        [XmlAttributeAttribute]

        public String DisplayRule = "";

        [XmlAttributeAttribute]

        public String InternalRule = "";
        /// <summary>
        /// Written as a child element, and skipped when null, which is its default.
        /// </summary>
        [XmlElementAttribute]

        public MetadataSubRules SubRules = null;



        /// <summary>
        /// Needed by XmlSerializer; SubRules stays null here.
        /// </summary>
        public ExportRules()

        {

            DisplayRule = "";

            InternalRule = "";

        }



        /// <summary>
        /// Does not set SubRules, so the caller has to assign it.
        /// </summary>
        public ExportRules(string displayRules, string internalRules)

        {

            DisplayRule = displayRules;

            InternalRule = internalRules;

        }

    }

}
