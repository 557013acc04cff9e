using System.Xml.Serialization;



namespace Pelvera.SPListX.Exporting.Model

{
    /// <summary>
    /// ID is a bool flag, not a number, despite its name.
    /// </summary>
    [XmlTypeAttribute("SourceItem", Namespace = "http://schemas.pelvera.com/SPListX/SourceItem/")]

    public class SourceItem

    {

        [XmlAttributeAttribute]

        public bool ID = false;

        /// <summary>
        /// Empty strings by default, so a missing attribute loads as empty rather than null.
        /// </summary>
        [XmlAttributeAttribute]

        public string DestinationLocationURL = "";

        [XmlAttributeAttribute]

        public string Path = "";

    }

}
