using System.Xml.Serialization;



namespace Pelvera.SPListX.Exporting.Model

{
    [XmlTypeAttribute("SearchOptions", Namespace = "http://schemas.pelvera.com/SPListX2007/searchoptions/")]

    public class SearchOptions

    {

        public enum SearchOptionsType

        {

            BatchFile,

            BrowseMode,

            BrowseFolder,

            ByID

        }



        /// <summary>
        /// No initializer, so a new object defaults to the first member, BatchFile.
        /// </summary>
        [XmlAttributeAttribute]

        public SearchOptionsType SearchBy;

    }

}
