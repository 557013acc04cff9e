/*
 * Stores the settings for a search query in public fields with defaults. BuildSearchQuery appends
 * them to the raw query text as parameter pairs, and GetResultType maps the nested
 * SearchResultType enum to a filter expression. BuildSearchQuery stores its output in _searchQuery
 * instead of returning it, so callers must set _query and the paging and flag fields first and
 * read _searchQuery afterwards.
 */
using System;
using System.Text;
using System.Net;

using Microsoft.SharePoint.Client;
using Pelvera.SharePoint;
using System.IO;

namespace Pelvera.SharePoint.Core
{
    public class FastQueryLanguage
    {
        /// <summary>
        /// AllResults has no case in GetResultType, so it maps to an empty filter.
        /// </summary>
        public enum SearchResultType
        {
            AllDocuments,
            WordDocuments,
            ExcelDocuments,
            PowerPointPresentation,
            Contacts,
            DataConnectionLibrary,
            DocumentLibrary,
            PictureLibrary,
            FormLibrary,
            Events,
            GenericList,
            Announcements,
            Links,
            Survey,
            DiscussionBoard,
            WikiPageLibrary,
            Issues,
            KPIList,
            Report,
            Tasks,
            ProjectTasks,
            AllResults,
        };

        /// <summary>
        /// Keeps the web and search service references; none of the members shown here read them.
        /// </summary>
        public FastQueryLanguage(SPWebCache web, SPSearchService associatedSearchService)
        {
            this._web = web;
            this._searchService = associatedSearchService;
        }

        /// <summary>
        /// Creates a new StringBuilder on each call, so rebuilding does not pile onto an earlier
        /// query. Values are appended as they are, without URL encoding. With defaults and _query
        /// "querytext='x'" it yields
        /// "querytext='x'&amp;selectproperties='Title,Path,Description,contentclass,LastModifiedTime,Author'&amp;startrow=1&amp;rowlimit=100&amp;enablestemming='False'&amp;trimduplicates='True'&amp;ignoreallnoisequery='True'".
        /// </summary>
        private void BuildSearchQuery()
        {
            try
            {
                this._searchQuery = new StringBuilder();
                // A null _query appends nothing, so the result would then begin with '&'.
                this._searchQuery.Append(this._query);
                this._searchQuery.Append("&selectproperties='Title,Path,Description,contentclass,LastModifiedTime,Author'");
                this._searchQuery.Append("&startrow=" + this._startAt.ToString());
                this._searchQuery.Append("&rowlimit=" + this._rowLimit.ToString());
                // Booleans format as "True" or "False" with a capital first letter inside the
                // quotes.
                this._searchQuery.AppendFormat("&enablestemming='{0}'", this._enableStemming);
                this._searchQuery.AppendFormat("&trimduplicates='{0}'", this._trimDuplicates);
                this._searchQuery.AppendFormat("&ignoreallnoisequery='{0}'", this._ignoreAllNoiseQuery);
            }
            catch (Exception e)
            {
                // If a step throws, _searchQuery keeps whatever was appended before the failure.
                LogFactory.Default().WriteError(Guid.Empty, "FastQueryLanguage", "BuildSearchQuery", e.Message);
            }
        }

        /// <summary>
        /// Switch from ResultType to filter text; any value without a case, such as AllResults,
        /// yields the empty string.
        /// </summary>
        public string GetResultType()
        {
            string resultType = string.Empty;
            switch (this._resultType)
            {
                case SearchResultType.AllDocuments:
                    {
                        // This version uses capitalized property names and compares IsDocument to
                        // '1'.
                        resultType = "IsDocument:equals(''1'')";
                        break;
                    }
                case SearchResultType.WordDocuments:
                    {
                        resultType = "FileExtension:OR(doc,docx,dot,docm,odt)";
                        break;
                    }
                case SearchResultType.ExcelDocuments:
                    {
                        resultType = "FileExtension:OR(xls,xlsx,xlsm,xlsb,ods)";
                        break;
                    }
                case SearchResultType.PowerPointPresentation:
                    {
                        resultType = "FileExtension:OR(ppt,pptx,pptm,odp)";
                        break;
                    }
                case SearchResultType.Contacts:
                    {
                        resultType = "contentclass:STS_ListItem_Contacts";
                        break;
                    }
                case SearchResultType.DataConnectionLibrary:
                    {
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
                // FormLibrary shares STS_ListItem_DocumentLibrary with no other case here;
                // DocumentLibrary uses the list class instead.
                case SearchResultType.FormLibrary:
                    {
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

        private readonly SPWebCache _web;
        private readonly SPSearchService _searchService;

        public ICredentials _credentials;

        public string _query;

        public string _viewFields;

        public bool _enableStemming;

        public bool _sitesOnly;

        public bool _listsOnly;

        public bool _foldersOnlu;

        public bool _itemsOnly;

        /// <summary>
        /// Without an initializer this starts at AllDocuments, the first enum member.
        /// </summary>
        public SearchResultType _resultType;

        /// <summary>
        /// Null until BuildSearchQuery runs, then replaced on each call.
        /// </summary>
        public StringBuilder _searchQuery;

        /// <summary>
        /// Wraps _resultType, which is also public, so setting either one changes the same value
        /// that GetResultType reads.
        /// </summary>
        public SearchResultType ResultType { get { return this._resultType; } set { this._resultType = value; } }

        public string _queryString = string.Empty;
        public string _allKeyword = string.Empty;
        public string _anyKeyword = string.Empty;
        public string _noneOfTheseWords = string.Empty;
        public string _phrase = string.Empty;

        /// <summary>
        /// Default paging requests 100 rows starting at row 1; these values become the rowlimit and
        /// startrow parameters.
        /// </summary>
        public long _rowLimit = 100;
        public long _startAt = 1;

        /// <summary>
        /// Of these defaulted flags, only _ignoreAllNoiseQuery and _trimDuplicates are written by
        /// BuildSearchQuery, together with _enableStemming, which defaults to false.
        /// </summary>
        public bool _ignoreAllNoiseQuery = true;
        public bool _trimDuplicates = true;
        public bool _implicitAndBehaviour = true;
        public bool _includeRelevanceResults = true;
        public bool _includeSpecialTermResults = true;
        public bool _includeHighDefinitionResults = true;

        public string _count;

        public string _errorMessage = string.Empty;

    }
}
