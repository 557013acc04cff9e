/*
 * Lists search result filter categories, each pinned to an explicit integer from 0 to 21, so a
 * stored or sent number always maps to the same member.
 */
namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Defines the type of search result filtering
    /// </summary>
    public enum SearchResultType
    {
        AllDocuments = 0,
        WordDocuments = 1,
        ExcelDocuments = 2,
        PowerPointPresentation = 3,
        Contacts = 4,
        DataConnectionLibrary = 5,
        DocumentLibrary = 6,
        PictureLibrary = 7,
        FormLibrary = 8,
        Events = 9,
        GenericList = 10,
        Announcements = 11,
        Links = 12,
        Survey = 13,
        DiscussionBoard = 14,
        WikiPageLibrary = 15,
        Issues = 16,
        KPIList = 17,
        Report = 18,
        Tasks = 19,
        ProjectTasks = 20,
        /// <summary>
        /// AllResults, at 21, is a separate member from AllDocuments, at 0.
        /// </summary>
        AllResults = 21
    }
}
