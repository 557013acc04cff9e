/*
 * Holds search settings as public fields and turns the ResultType setting into a filter string for
 * a FAST-style query, either a file-extension list or a content-class match. The constructor only
 * stores the web and search service it is given. GetResultType reads nothing but ResultType, so it
 * can be called at any time after ResultType is set.
 */
using Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Core
{
    public class FastQuery2010Language
    {
        /// <summary>
        /// Keeps the web and search service references; none of the members shown here read them.
        /// </summary>
        public FastQuery2010Language(SPWebCache web, SPSearchService associatedSearchService)
        {
            this._web = web;
            this._searchService = associatedSearchService;
        }

        /// <summary>
        /// QueryString starts as an empty string rather than null. The numeric and boolean fields
        /// have no initializers, so they start at 0 and false.
        /// </summary>
        public string QueryString = string.Empty;
        public long StartAt;
        public long RowLimit;
        public bool EnableStemming;
        public bool TrimDuplicates;
        public bool IncludeRelevanceResults;
        public bool IgnoreAllNoiseQuery;
        public SearchResultType ResultType;

        /// <summary>
        /// Maps ResultType to a filter expression through a switch. A value without a matching case
        /// leaves the result as the empty string.
        /// </summary>
        public string GetResultType()
        {
            string resultType = string.Empty;
            switch (this.ResultType)
            {
                case SearchResultType.AllDocuments:
                    {
                        // Uses lowercase property names and compares against 'true'. The doubled
                        // single quotes are part of the C# string as written, whereas
                        // FastQueryLanguage compares IsDocument to '1'.
                        resultType = "isdocument:equals(''true'')";
                        break;
                    }
                case SearchResultType.WordDocuments:
                    {
                        // File-type cases match on an OR of extensions. WordDocuments, for
                        // example, matches doc, docx, dot, docm or odt.
                        resultType = "fileextension:OR(doc,docx,dot,docm,odt)";
                        break;
                    }
                case SearchResultType.ExcelDocuments:
                    {
                        resultType = "fileextension:OR(xls,xlsx,xlsm,xlsb,ods)";
                        break;
                    }
                case SearchResultType.PowerPointPresentation:
                    {
                        resultType = "fileextension:OR(ppt,pptx,pptm,odp)";
                        break;
                    }
                case SearchResultType.Contacts:
                    {
                        // From here on, cases select by SharePoint content class instead of by
                        // file extension.
                        resultType = "contentclass:STS_ListItem_Contacts";
                        break;
                    }
                case SearchResultType.DataConnectionLibrary:
                    {
                        // DataConnectionLibrary and DocumentLibrary use STS_List_ classes, which
                        // match lists; the other content-class cases use STS_ListItem_ classes.
                        resultType = "contentclass:STS_List_DataConnectionLibrary";
                        break;
                    }
                case SearchResultType.DocumentLibrary:
                    {
                        resultType = "contentclass:STS_List_DocumentLibrary";
                        break;
                    }
                case SearchResultType.PictureLibrary:
                    {
                        resultType = "contentclass:STS_ListItem_PictureLibrary";
                        break;
                    }
                case SearchResultType.FormLibrary:
                    {
                        // FormLibrary filters on STS_ListItem_DocumentLibrary, the item class,
                        // while DocumentLibrary above filters on the list class
                        // STS_List_DocumentLibrary.
                        resultType = "contentclass:STS_ListItem_DocumentLibrary";
                        break;
                    }
                case SearchResultType.Events:
                    {
                        resultType = "contentclass:STS_ListItem_Events";
                        break;
                    }
                case SearchResultType.GenericList:
                    {
                        resultType = "contentclass:STS_ListItem_GenericList";
                        break;
                    }
                case SearchResultType.Announcements:
                    {
                        resultType = "contentclass:STS_ListItem_Announcements";
                        break;
                    }
                case SearchResultType.Links:
                    {
                        resultType = "contentclass:STS_ListItem_Links";
                        break;
                    }
                case SearchResultType.Survey:
                    {
                        resultType = "contentclass:STS_ListItem_Survey";
                        break;
                    }
                case SearchResultType.DiscussionBoard:
                    {
                        resultType = "contentclass:STS_ListItem_DiscussionBoard";
                        break;
                    }
                case SearchResultType.WikiPageLibrary:
                    {
                        // WikiPageLibrary filters on the STS_ListItem_WebPageLibrary class.
                        resultType = "contentclass:STS_ListItem_WebPageLibrary";
                        break;
                    }
                case SearchResultType.Issues:
                    {
                        resultType = "contentclass:STS_ListItem_IssueTracking";
                        break;
                    }
                case SearchResultType.KPIList:
                    {
                        resultType = "contentclass:STS_ListItem_432";
                        break;
                    }
                case SearchResultType.Report:
                    {
                        resultType = "contentclass:STS_ListItem_433";
                        break;
                    }
                case SearchResultType.Tasks:
                    {
                        resultType = "contentclass:STS_ListItem_Tasks";
                        break;
                    }
                case SearchResultType.ProjectTasks:
                    {
                        resultType = "contentclass:STS_ListItem_GanttTasks";
                        break;
                    }
            }
            return resultType;
        }

        /// <summary>
        /// Set once in the constructor and readonly afterwards.
        /// </summary>
        private readonly SPWebCache _web;
        private readonly SPSearchService _searchService;
    }
}
