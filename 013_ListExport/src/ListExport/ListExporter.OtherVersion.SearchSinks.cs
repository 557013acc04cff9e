/*
 * Search results reach the exporter through one of two sinks. One appends each result as a row of
 * the exporter's item table, and the other hands it straight to the exporter. SearchCollector
 * carries a search request's url, query and service type, and picks its sink once, in its
 * constructor, from the search buffering setting. Each collected result is then passed on as
 * title, path, created and modified strings, or, when the owner's IsBufferingEnabled is false,
 * ZYKeJ is called with AutoQuery instead. ExportState pairs a text with an optional index for
 * display.
 */
using System;
using System.Data;

using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.Search;

namespace ListExport
{
    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        internal class BufferedSearchSink : ISearchResultDispatcher
        {
            /// <summary>
            /// Holds the item table's row collection as captured at construction, so added rows
            /// land in that table.
            /// </summary>
            private DataRowCollection rows;

            internal BufferedSearchSink(ListExporter objList)
            {
                rows = objList.ItemTable.Rows;
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ach(), a.ExportStrings.Ή(), objList.ItemTable.Columns.Count.ToString());
            }

            public void DispatchSearchResult(string title, string path, string createdDate, string modifiedDate)
            {
                try
                {
                    // Values are logged before the insert, so a row that fails to insert still
                    // shows up in the log.
                    Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ach(), a.ExportStrings.aci(), title, path, createdDate, modifiedDate);

                    //Inserting the data into Datatable structure defined earlier.
                    rows.Add(new object[] { title, path, createdDate, modifiedDate });
                }
                catch (Exception Exp)
                {
                    // A failed insert is logged by message and that result is dropped, so one bad
                    // row does not stop later results. An example is more values than the table
                    // has columns, which DataRowCollection.Add rejects.
                    Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ach(), a.ExportStrings.Έ(), Exp.Message);
                }
            }
        }

        internal class DirectSearchSink : ISearchResultDispatcher
        {
            private ListExporter exporter;

            internal DirectSearchSink(ListExporter objList)
            {
                exporter = objList;
            }

            public void DispatchSearchResult(string title, string path, string createdDate, string modifiedDate)
            {
                // Dispatches by path first, then passes the full values to feycZZ. Note that
                // feycZZ takes modified before created, the reverse of this method's parameter
                // order.
                exporter.DispatchExport(path);
                exporter.feycZZ(title, path, modifiedDate, createdDate);
            }
        }

        private class SearchCollector : __nb4d7df16034c50d179745818.ISearchRequest, ExportRequests.IUrlRequest, 
            ExportRequests.IResultCollector, ExportRequests.IRequestCallback
        {
            private ListExporter owner;
            private string url;
            private __nb4d7df16034c50d179745818.SearchRequestBase searchQuery;
            private SearchServiceType serviceType;
            private ISearchResultDispatcher sink;

            internal SearchCollector(ListExporter objList, string sourceUrl, __nb4d7df16034c50d179745818.SearchRequestBase query, SearchServiceType type)
            {
                owner = objList;
                url = sourceUrl;
                searchQuery = query;
                serviceType = type;
                // The sink is fixed for the collector's lifetime; changing the setting later does
                // not affect an existing collector.
                if (objList.ExportSettings.SearchRuleSettings.EnableSearchBuffering)
                {
                    sink = new ListExporter.BufferedSearchSink(objList);
                }
                else
                {
                    sink = new ListExporter.DirectSearchSink(objList);
                }
            }
            public __nb4d7df16034c50d179745818.SearchRequestBase SearchQuery
            {
                get { return searchQuery; }
            }
            public SearchServiceType SearchServiceType
            {
                get { return serviceType; }
            }
            // Invoked on every search result item returned...
            public void OnCollect(ExportRequests.ItemResultWithIndex srchResult)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.acd(), a.ExportStrings.º(), System.DateTime.Now.ToString(a.ExportStrings.ace()));
                //--------------------------------------------------------------
                // Extract data from each search result item...
                //--------------------------------------------------------------
                __nb4d7df16034c50d179745818.SearchResultParameters searchResult = (__nb4d7df16034c50d179745818.SearchResultParameters)srchResult;
                try
                {
                    // This flag is the owner's IsBufferingEnabled, not the EnableSearchBuffering
                    // setting used to choose the sink. Both sink types are reached only when this
                    // is true.
                    if (owner.IsBufferingEnabled)
                    {
                        // Each accessor and ToString call runs separately for the log and for the
                        // dispatch.
                        Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.acf(), a.ExportStrings.acg(), searchResult.BYp5WZ(), searchResult.Path(), searchResult.Created().ToString(), searchResult.Modified().ToString());
                        sink.DispatchSearchResult(searchResult.BYp5WZ(), searchResult.Path(), searchResult.Created().ToString(), searchResult.Modified().ToString());
                    }
                    else
                    {
                        //GUARD to cancel CON-SRCH
                        owner.gj.RequestManager.ZYKeJ(RequestType.AutoQuery);
                    }
                }
                catch (Exception exp)
                {
                    // Exceptions from the sink or the request manager are logged by message only,
                    // so collection carries on with the next result.
                    Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.acf(), a.ExportStrings.acg(), exp.Message);
                }
            }
            public string Url
            {
                get { return url; }
            }
        }
        private struct ExportState
        {
            private int number;
            private string text;

            internal ExportState(string value)
            {
                // -1 marks a state with no index, which ToDisplayString shows as the text alone.
                number = -1;
                text = value;
            }
            internal ExportState(int index, string value)
            {
                number = index;
                text = value;
            }
            internal string ToDisplayString()
            {
                // A default ExportState has number 0, not -1, so it goes through the formatted
                // branch with a null text.
                if (number == -1)
                {
                    return text;
                }
                // The format receives the text as argument 0 and the index as argument 1. For
                // example, ExportState(3, "Items") formats with "Items" and 3.
                return string.Format(a.ExportStrings.acc(), text, number);
            }
        }

        /// <summary>
        /// Declares no members, so all of its behavior comes from ItemHandlerBase.
        /// </summary>
        private class FileItemExportHandler : ItemHandlerBase
        {
        }

        private class FolderExportHandler : ItemHandlerBase
        {
        }

        private class ListItemExporter : ItemHandlerBase
        {
        }
    }
}
