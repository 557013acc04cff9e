using System;

using System.Xml.Serialization;





namespace Pelvera.SPListX.Exporting.Model

{

    /// <summary>
    /// All six parts are plain strings, so operator, type and relation are kept only as text and
    /// never checked here.
    /// </summary>
    [XmlTypeAttribute("MetadataSubRule", Namespace = "http://schemas.pelvera.com/SPListX2007/subrule/")]

    public class MetadataSubRules

    {

        [XmlAttributeAttribute]

        public String DisplayName = "";

        [XmlAttributeAttribute]

        public String InternalName = "";

        [XmlAttributeAttribute]

        public String Operator = "";

        [XmlAttributeAttribute]

        public String Value = "";

        [XmlAttributeAttribute]

        public String Type = "";

        [XmlAttributeAttribute]

        public String Relation = "";

        /// <summary>
        /// Needed by XmlSerializer; it sets every part to an empty string so none loads as null.
        /// </summary>
        public MetadataSubRules()

        {

            DisplayName = "";

            InternalName = "";

            Operator = "";

            Value = "";

            Type = "";

            Relation = "";

        }

        /// <summary>
        /// Stores the arguments unchanged and in this order; passing them in the wrong order swaps
        /// fields with no error.
        /// </summary>
        public MetadataSubRules(string displayName, string internalName, string operators, string value, string type, string relation)

        {

            DisplayName = displayName;

            InternalName = internalName;

            Operator = operators;

            Value = value;

            Type = type;

            Relation = relation;

        }

    }

}
