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

            ByID,

            // 014's name for the mode whose results come from the task's own items file.
            FileContents = BrowseMode,

            // The engine ListExporter's search by a site query (its batch settings decide the file names); a value of its
            // own (after FileContents = BrowseMode it would take BrowseFolder's 2).
            SPSiteSyntax = 4,
            // 015's search export page: the SharePoint objects added to the task's items (its content table) by their
            // addresses, which the engine exports as the task's own items.
            Url = BrowseMode,
            // 015's older batch page names the batch file (0) and the live items (1) so.
            Batch = BatchFile,
            Live = BrowseMode,
            // 015's task details and report: the search by a site query, and the preview (a kind of its own).
            SearchByQuery = SPSiteSyntax,
            Preview = 6,
            // 015's activity report: the search by a SQL query and no search (kinds of their own).
            SQL = 7,
            None = 8

        }



        /// <summary>
        /// No initializer, so a new object defaults to the first member, BatchFile.
        /// </summary>
        [XmlAttributeAttribute]

        public SearchOptionsType SearchBy;

    }

}
