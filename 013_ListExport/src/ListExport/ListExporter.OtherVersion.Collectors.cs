/*
 * Records the results of each export in an in-memory DataSet with one summary table and one
 * targets table, and writes that DataSet out as an XML report. It also holds the collectors that
 * pass retrieved list items on to item handlers. WriteSummaryRow and SaveReport each keep one
 * current row, which is added on the first call and overwritten on later calls. SaveReport
 * rewrites the whole report file every time it runs. ListCollector<T> builds the view query for
 * one list and routes items first through a LoggingExportHandler and later through a
 * DirectExportHandler. ListSearchHandler and FileExportWorker resolve one source, fill the
 * exporter's shared status fields and record the outcome through those row and report methods.
 */
#pragma warning disable 1591

namespace ListExport
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Globalization;
    using System.IO;
    using System.Text;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.SPListX.Exporting.ProcessManagement;
    using Pelvera.SPListX.Exporting.Model;
    
public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
{

	/// <summary>
	/// Creates a new DataSet and both tables, replacing any earlier ones. Column order is a
	/// contract: WriteSummaryRow and SaveReport fill rows from positional object arrays. The
	/// summary table takes five values (uniqueCount first, then four strings) and the targets table
	/// takes twenty-four, so adding or moving a column here means changing those arrays too.
	/// </summary>
	void BuildSchema2()
	{
        //Creates the DataTables with their columns that are used to record the information of the individual export requests.
        resultsSet = new DataSet(a.ExportStrings.asa());
        XmlSummaryTable = new DataTable(a.ExportStrings.asb());
        // With MappingType.Attribute, WriteXml writes the column as an attribute of each row
        // element rather than as a child element.
        XmlSummaryTable.Columns.Add(new DataColumn(a.ExportStrings.asc(), typeof(System.Int32), "", MappingType.Attribute));
        XmlSummaryTable.Columns.Add(new DataColumn(a.ExportStrings.asd(), typeof(System.String), "", MappingType.Attribute));
        XmlSummaryTable.Columns.Add(new DataColumn(a.ExportStrings.ase(), typeof(System.String), "", MappingType.Attribute));
        XmlSummaryTable.Columns.Add(new DataColumn(a.ExportStrings.asf(), typeof(System.String), "", MappingType.Attribute));
        XmlSummaryTable.Columns.Add(new DataColumn(a.ExportStrings.asg(), typeof(System.String), "", MappingType.Attribute));

        XmlTargetsTable = new DataTable(a.ExportStrings.ash());
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asi(), typeof(System.String), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asj(), typeof(System.String), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.ask(), typeof(System.String), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asl(), typeof(System.String), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.aea(), typeof(System.String), "", MappingType.Attribute));
        // The sixth targets column holds the ViewList list object and is mapped as an element, not
        // an attribute.
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asm(), typeof(List<ListViewInformation>), "", MappingType.Element));
        // The two Double columns receive ReceivedSize and ExportedSize, in that order.
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asn(), typeof(System.Double), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.aso(), typeof(System.Double), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asp(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asq(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asr(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.ass(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.ast(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asu(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asv(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asw(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asx(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asy(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.asz(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.ata(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.atb(), typeof(System.String), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.atc(), typeof(System.String), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.atd(), typeof(System.Int32), "", MappingType.Attribute));
        XmlTargetsTable.Columns.Add(new DataColumn(a.ExportStrings.ate(), typeof(System.String), "", MappingType.Attribute));

        // Both tables must belong to resultsSet so that a single WriteXml call in SaveReport
        // serializes them together.
        resultsSet.Tables.Add(XmlSummaryTable);
        resultsSet.Tables.Add(XmlTargetsTable);

	}

	void WriteSummaryRow()
	{
        try
        {
            // The first call adds a row and keeps a reference to it. Later calls replace its
            // ItemArray, so the summary table always holds exactly one row.
            if(summaryTableRecord == null)
            {
                summaryTableRecord = XmlSummaryTable.Rows.Add(new object[] { uniqueCount, Separator, Suffix, ExportTitle, CurrentStep });
            }
            else
            {
                summaryTableRecord.ItemArray = new object[] { uniqueCount, Separator, Suffix, ExportTitle, CurrentStep };
            }
            // Commits the added or modified row so the table has no pending changes.
            XmlSummaryTable.AcceptChanges(); 
        }
        catch (Exception exp)
        {
            // Failures are only logged. A caller cannot tell whether the row was written.
            Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.arz(), exp.Message);
        }
	}

    void SaveReport()
    {
        // The URL recorded for the target comes from ExportConfig when a list is loaded. Otherwise
        // it is currentUrl only when requestMode equals one fixed string, and an empty string in
        // every other case.
        String url = String.Empty;
        try
        {
            if (ExportConfig != null)
            {
                url = ExportConfig.GetUrl();
            }
            else
            {
                if (requestMode == a.ExportStrings.й())
                {
                    url = currentUrl;
                }
                else
                {
                    url = "";
                }
            }
            
            // A new target row is started when none exists yet, or when the URL differs, ignoring
            // case, from the one the last row was started for. For example, exporting list A and
            // then list B yields two rows, while repeated calls for A keep updating A's row.
            if (summaryTableTargetRecord == null || (String.Compare(url, TargetTable, true) != 0))
            {
                // The object array must follow the order of the twenty-four columns in
                // BuildSchema2. ListRootUrl is lowercased, and it must not be null or ToLower
                // throws.
                summaryTableTargetRecord = XmlTargetsTable.Rows.Add(new object[] { targetId, ListRootUrl.ToLower(),
                    currentFolderPath, url, targetDescription, ViewList, ReceivedSize, 
                    ExportedSize, NumberOfExceptionsRecord, TargetsEvaluationLimit, TargetsEvaluationMaximum,
                    TargetsTargetsLimit, TargetsTargetsMaximum, TargetTargetStatus, TargetsWindowsRefusalErrors, TargetsCAMLRefusalErrors,
                    TargetsAccessDenyErrors, TargetsSizeErrors, TargetsNonExistentErrors, failureCount, lastResponse,
                    statusDetail, exportResult, Culture 
                });
                // Remembers which URL and folder the current row belongs to, so the comparison
                // above can detect the next target.
                TargetTable = url;
                MetadataPath = currentFolderPath;
            }
            else
            {
                // The same target as before, so its row is overwritten in place with the current
                // counters and texts.
                summaryTableTargetRecord.ItemArray = new object[] { targetId, ListRootUrl.ToLower(),
                    currentFolderPath, url, targetDescription, ViewList, ReceivedSize, 
                    ExportedSize,  NumberOfExceptionsRecord, TargetsEvaluationLimit, TargetsEvaluationMaximum,
                    TargetsTargetsLimit, TargetsTargetsMaximum, TargetTargetStatus, TargetsWindowsRefusalErrors,TargetsCAMLRefusalErrors,
                    TargetsAccessDenyErrors, TargetsSizeErrors, TargetsNonExistentErrors, failureCount, lastResponse,
                    statusDetail, exportResult, Culture
                };
            }
            XmlTargetsTable.AcceptChanges();
            resultsSet.AcceptChanges();

            // The report path is a plain string concatenation of reportDirectory and a fixed name.
            string logFilename = reportDirectory + a.ExportStrings.arx();

            // An existing file is truncated and a missing one is created. Either way the file ends
            // up holding the full DataSet, all rows so far, after every call.
            using (FileStream myItemFileStream = new FileStream(logFilename, File.Exists(logFilename) ? FileMode.Truncate : FileMode.CreateNew, FileAccess.Write))
            {
                resultsSet.WriteXml(myItemFileStream);
            }
        }
        catch (Exception exc)
        {
            // Table or file errors are logged and swallowed, so the export continues without an
            // updated report.
            Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.ary(), exc.Message);
        }
    }

    /// <summary>
    /// Write-only. It stores into statusText, the same field the collectors below also assign
    /// directly.
    /// </summary>
    public String StatusText
    {
        set { statusText = value; }
    }

    public int ErrorCode
    {
        set { errorCode = value; }
    }

    public String SourceUrl
    {
        set { sourceUrl = value; }
    }

    public String TargetPath
    {
        set { targetPath = value; }
    }

    public String ExportTitle
    {
        get { return exportTitle; }
        set { exportTitle = value; }
    }

    /// <summary>
    /// Appends one entry, built from sourceUrl and targetPath joined by fixed strings, to
    /// metaDataFileNames. Both values must be set through their setters before this is called.
    /// </summary>
    public void TrackMetadata()
    {
        metaDataFileNames = AppendPathSegment(metaDataFileNames, sourceUrl + a.ExportStrings.arw() + targetPath + a.ExportStrings.aev());
    }

    /// <summary>
    /// With a null or empty URL it starts a new file: the part counter and ViewName are reset and
    /// fileCounter is pre-incremented, so successive calls give numbers 1, 2, 3. With a URL it
    /// formats that URL with the next part number, which restarts at 1 after each reset.
    /// </summary>
    string BuildFileName(String url)
    {
        if (string.IsNullOrEmpty(url))
        {
            ResetCounters();
            return string.Format(a.ExportStrings.arv(), ++fileCounter);
        }
        else
        {
            return string.Format(a.ExportStrings.acc(), url, ++partCounter);
        }
    }

    void ResetCounters()
    {
        partCounter = 0;
        ViewName = String.Empty;
    }

    /// <summary>
    /// Runs once, before the type is first used, so every instance shares the same header and
    /// footer texts.
    /// </summary>
    static ListExporter()
    {
        headerText = a.ExportStrings.art();
        footerText = a.ExportStrings.aru();
    }


	/// <summary>
	/// One collector per list request. T supplies the item handler and must have a public
	/// parameterless constructor. Items arrive through OnCollect and are passed to
	/// elementCollector, which starts as a logging wrapper and may be swapped for a direct handler
	/// while collection runs.
	/// </summary>
	public class ListCollector<T> : ExportRequests.IListItemCollector, ExportRequests.ICollectHandler, ExportRequests.IViewSource, ExportRequests.INotificationHandler, ExportRequests.IRequestCallback where T : ItemHandlerBase, new()
	{
        ListExporter owner;
        string url;
        string relativeUrl;
        string listName;
        Guid listId;
        RemoteObjects.ViewElement viewElement;
        double weight;
        double remainingWeight;
        double completedWeight;
        string targetFolder;
        RemoteObjects.SiteNode ExportLicense;
        RemoteObjects.DocumentEntry ExportConfig;
        RemoteObjects.IQueryString viewQuery;
        Guid viewId;
        ItemHandlerBase targetHandler;
        ElementCollector elementCollector;
        int collectedCount;
        int rowLimit;
        int folderIndex;
        int ignoredCount;

        /// <summary>
        /// Builds the query for the list. It requires parent.ExportConfig to be non-null, because
        /// its site and fields are read immediately.
        /// </summary>
        internal ListCollector(ListExporter parent, string url, string listRelativeUrl, string listName, System.Guid listId, 
            RemoteObjects.ViewElement view, Double listWeight, String folder)
		{
            owner = parent;
            this.url = url;
            relativeUrl = listRelativeUrl;
            this.listName = listName;
            this.listId = listId;
            viewElement = view;
            weight = listWeight;
            remainingWeight = listWeight;
            completedWeight = owner.CompletedWeight;
            targetFolder = folder;

            ExportLicense = owner.ExportConfig.GetSite();

            // A local copy of the owner's current list. The collector keeps working with this one
            // even if the owner later moves on to another list.
            ExportConfig = owner.ExportConfig;

            viewQuery = new RemoteObjects.IQueryString();


            // viewId stays Guid.Empty when no view is given.
            if (view != null)
            {
                viewId = view.GetViewId();
            }

            //Names of the fields to be included in the query.

            StringBuilder tmp = new StringBuilder();

            // Each field's formatted internal name is wrapped between two fixed strings and
            // appended, producing the view-fields text for the query.
            foreach (RemoteObjects.FieldMapping item in ExportConfig.GetFields())
            {
                tmp.Append(a.ExportStrings.Ө() + FieldNameResolver.ValueFormatter.Format(item.GetInternalName()) + a.ExportStrings.ө());
            }

            viewQuery.SetViewFields(tmp.ToString());

            // Recursion is set on the site's request manager itself, not on this query object.
            ExportConfig.GetSite().RequestManager.SetRecursive(true);

            viewQuery.SetScope(a.ExportStrings.acj());
            viewQuery.SetOptions(a.ExportStrings.И());

            // Equivalent to new T(). The handler is then prepared with the exporter, the list, the
            // view, the list name and the target folder.
            targetHandler = (ItemHandlerBase)Activator.CreateInstance(typeof(T));
            targetHandler.Prepare(parent, ExportConfig, viewElement, this.listName, folder);

		    // If an earlier collector has already switched the owner to aborted mode, this one
		    // starts with a direct handler and skips the handler's query rewrite. Otherwise the
		    // handler may adjust the query, and items go through the logging wrapper.
		    if (owner.IsAborted)
            {
                elementCollector = CreateExportHandler();
            }
            else
            {
                viewQuery = targetHandler.GetQueryString(ref viewQuery);
                elementCollector = new LoggingExportHandler(targetHandler);
            }

            // Logs the handler type together with the final query text that will be sent.
            Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ack(), a.ExportStrings.acl(), new object[] { targetHandler.ExportHandlerType, viewQuery.GetText() });
        }

		/// <summary>
		/// Read from the owner's settings on every access, so a settings change takes effect
		/// immediately.
		/// </summary>
		public bool CollectFolderOnly
		{
			get { return owner.ExportSettings.FolderOptions.ImportFolderStructureOnly ;}
		}

		public Pelvera.SharePoint.Remoting.RequestManagement.RequestResultType CollectResultType
		{
			get { return Pelvera.SharePoint.Remoting.RequestManagement.RequestResultType.ListItems;}
		}

		public void OnEndCollect(Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectState state)
		{
		
		}

        public String RelativeUrl
        {
            get { return relativeUrl; }
        }

		/// <summary>
		/// Resets the per-collection count before each collection pass.
		/// </summary>
		public void OnPrepareCollect()
		{
            collectedCount = 0;
		}

        public System.Guid ViewGuid
        {
            get { return viewId; }
        }

        public RemoteObjects.IQueryString ViewQuery
		{
            get { return viewQuery; }
		}

		public System.Guid ListGuid
		{
            get { return listId; }
		}

		public String Url
		{
            get { return url; }
		}

        public Int32 RowLimit
		{
            get { return rowLimit; }
        }

        /// <summary>
        /// The result is cast with as, so a result that is not an IItemResult reaches the handler
        /// as null.
        /// </summary>
        public void OnCollect(ExportRequests.ItemResultWithIndex result)
        {

            try
            {
                elementCollector.OnExport(result as ExportRequests.IItemResult);
            }
            catch (Exception exp)
            {
                // Handler errors are logged per item, so one bad item does not stop the rest of
                // the collection.
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ә(), a.ExportStrings.acg(), exp.Message);
            }
        }

        public void OnNotify(NotificationEventType notificationEventType)
        {
            // Only page-change notifications matter here. All other event types are ignored.
            if (notificationEventType == NotificationEventType.PageChanged)
            {
                // The exact type comparison means the switch happens only while the logging
                // wrapper is active. Once the direct handler is in place, later page changes do
                // nothing.
                if (typeof(LoggingExportHandler).Equals(elementCollector.GetType()))
                {
                    
                    elementCollector  = CreateExportHandler();
                    // Setting IsAborted makes every collector constructed afterwards for this
                    // owner start directly with a direct handler.
                    owner.IsAborted = true;

                    Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ұ(), a.ExportStrings.һ(), a.ExportStrings.Ә());
                }
            }
        }

        /// <summary>
        /// Resets the owner's writing and pause flags, turns on immediate flushing and writes a
        /// progress update. It then wraps a freshly prepared handler in a DirectExportHandler.
        /// </summary>
        ElementCollector CreateExportHandler()
        {
            ElementCollector theHandler = null;

            try
            {
                owner.isWriting = false;
                owner.IsPaused = false;

                owner.TaskRunnerEventSource.SetImmediateFlush(true);

                // Progress is written only when the owner has a list URL.
                if (!string.IsNullOrEmpty(owner.ListUrl))
                {
                    owner.statusText = a.ExportStrings.ҳ();
                    owner.ExportToFile();
                }

                // A Folder-type handler is replaced by a file handler when the list type is 1 and
                // by a list item handler otherwise. Any other handler type gets a
                // FolderExportHandler.
                if (targetHandler.ExportHandlerType == ListItemExportHandlerType.Folder)
                {
                    ItemHandlerBase folderFilterHandler;
                    if (ExportConfig.GetListType() != 1)
                    {
                        folderFilterHandler  = (ItemHandlerBase)new ListItemExporter();
                    }
                    else
                    {
                        folderFilterHandler = (ItemHandlerBase)new FileItemExportHandler();
                    }
                    folderFilterHandler.Prepare(owner, ExportConfig, viewElement, listName, targetFolder);
                    theHandler = new DirectExportHandler(folderFilterHandler);
                }
                else
                {
                    // folderIndex is pre-incremented, so the first call on a collector names the
                    // folder with 1, using the same pattern as BuildFileName's part names.
                    String folderName = String.Format(a.ExportStrings.acc(), targetFolder, ++folderIndex);
                    ItemHandlerBase itemNotInFolderFilterHandler = (ItemHandlerBase)new FolderExportHandler();
                    itemNotInFolderFilterHandler.Prepare(owner, ExportConfig, viewElement, listName, folderName);
                    theHandler = new DirectExportHandler(itemNotInFolderFilterHandler);
                }
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Ҹ(), a.ExportStrings.ҹ(), exp.Message);
            }

            // Errors are logged in the catch block, but a missing handler is then raised as
            // ApplicationException. Callers therefore never receive null.
            if (theHandler == null)
            {
                throw new ApplicationException(a.ExportStrings.Һ());
            }

            return theHandler;
        }

        /// <summary>
        /// Counts skipped items, shows the count in the status text and sets ListRootUrl from the
        /// node's attribute when present, or from a name formatted with the item id otherwise. It
        /// then writes progress.
        /// </summary>
        public void OnIgnore(ExportRequests.ItemResultWithIndex result)
        {
            try
            {
                // If the result is not an IItemResult, theItem is null. The resulting exception is
                // caught and logged, and nothing further is written.
                ExportRequests.IItemResult theItem = result as ExportRequests.IItemResult;
                ignoredCount++;

                owner.statusText = String.Format(a.ExportStrings.Ү(), ignoredCount);
                if (theItem.GetNode()  != null && theItem.GetNode().HasAttribute(a.ExportStrings.ү()))
                {
                    owner.ListRootUrl = theItem.GetNode().GetAttribute(a.ExportStrings.ү());
                }
                else
                {
                    owner.ListRootUrl = String.Format(a.ExportStrings.Ұ(), theItem.GetId());
                }

                owner.ExportToFile();
                owner.TaskRunnerEventSource.SetImmediateFlush(true);
                return;
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ұ(), a.ExportStrings.Ҳ(), exp.Message);
            }
        }
	}
    
    /// <summary>
    /// Wraps an item handler and logs an entry before and after each item, each carrying the item
    /// id.
    /// </summary>
    public class LoggingExportHandler : ElementCollector
    {
        ItemHandlerBase targetHandler;

        public LoggingExportHandler(ItemHandlerBase handler)
        {
            targetHandler = handler;
        }

        public void OnExport(ExportRequests.IItemResult itemResult)
        {
            try
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ҝ(), a.ExportStrings.Ҝ(), new object[] { a.ExportStrings.Ң(), itemResult.GetId() });
                // A null handler is tolerated: the item is logged but not exported.
                if (targetHandler != null)
                {
                    targetHandler.Export(itemResult);
                }
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ҝ(), a.ExportStrings.Ҝ(), new object[] { a.ExportStrings.ң(), itemResult.GetId() });
            }
            catch (Exception exp)
            {
                // When Export throws, the "after" log entry is skipped and only the error message
                // is logged.
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ҝ(), a.ExportStrings.Ҝ(), exp.Message);
            }
        }
    }

    /// <summary>
    /// Passes each item straight to the handler without per-item logging. Errors are logged and not
    /// rethrown.
    /// </summary>
    public class DirectExportHandler : ElementCollector
    {
        ItemHandlerBase targetHandler;

        public DirectExportHandler(ItemHandlerBase handler)
        {
            targetHandler = handler;
        }

        public void OnExport(ExportRequests.IItemResult itemResult)
        {
            try
            {
                targetHandler.Export(itemResult);
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.қ(), a.ExportStrings.Ҝ(), exp.Message);
            }
        }
    }

    /// <summary>
    /// Exports a single source URL. It resolves the URL to a site, list, view, item or files object
    /// and then runs the matching list or site export on the owner.
    /// </summary>
    internal class ListSearchHandler : ExportTaskBase
    {
        ListExporter owner;

        internal ListSearchHandler(ListExporter parent)
        {
            owner = parent;
        }

        public void ExportSearchResult(String url)
        {
            String targetName = String.Empty;
            String displayName = String.Empty;
            String fileName = String.Empty;
            String savedFolderPath = String.Empty;

            // A null or empty URL does nothing at all.
            if (!string.IsNullOrEmpty(url))
            {
                // Cuts the URL at the last occurrence of a fixed marker string.
                if (url.Contains(a.ExportStrings.њ()))
                {
                    url = url.Substring(0, url.LastIndexOf(a.ExportStrings.њ()));
                }
                // The decoded URL becomes the parent location and the current URL, and later
                // drives the remote lookup.
                owner.decodedUrl = owner.DecodeUrlSegment(url);
                owner.parentLocation = owner.decodedUrl;
                owner.currentUrl = owner.decodedUrl;

                owner.isTargetRecorded = false;

                try
                {
                    RemoteObjectType remoteType = 0;

                    object obj = null;

                    // sourceFolderPath is restored in the finally block, however the export ends.
                    savedFolderPath = owner.sourceFolderPath;
                    // Passing null starts a new file number and resets the part counter. Only the
                    // file counter carries over between targets.
                    fileName = owner.BuildFileName(null); 
                    // Because && binds tighter than ||, the object is resolved again when
                    // LastError is empty, or when currentUrl differs from LastError (ignoring
                    // case) and, after lowercasing both, does not contain LastError plus a fixed
                    // suffix. Otherwise resolution is skipped and the ExportConfig from the
                    // previous call is reused below.
                    if (owner.LastError == string.Empty || string.Compare(owner.LastError, owner.currentUrl, true, CultureInfo.InvariantCulture) != 0 && !FieldNameResolver.ValueFormatter.ContainsText(owner.currentUrl.ToLower(), owner.LastError.ToLower() + a.ExportStrings.ћ()))
                    {
                        owner.TaskRunnerEventSource.SetImmediateFlush(true);

                        owner.statusText = a.ExportStrings.ќ();
                        owner.detailText = a.ExportStrings.ў();
                        owner.ListRootUrl = owner.currentUrl;

                        owner.currentTarget = owner.currentUrl;
                        owner.currentItemName = "";

                        owner.targetCount = 1;

                        owner.currentFolderPath = owner.sourceFolderPath;
                        owner.sourceLabel = a.ExportStrings.Ь();
                        owner.targetLabel = a.ExportStrings.Ь();

                        owner.ExportToFile();

                        // A new request manager is created for every resolution, using the owner's
                        // credentials, connection settings, authentication, provider and timeout,
                        // and is forced to the client object model.
                        owner.requestManager = new ExportRequests.RequestManager(owner.credentials, owner.GetConnectionSettings(), owner.authentication, owner.ExportSettings.SourceSite.Provider, owner.timeout);
                        owner.requestManager.SetConnectionType(ConnectionType.ClientObjectModel);

                        // remoteType is filled by reference. Zero together with a null object
                        // means nothing was found.
                        obj = owner.FetchRemoteObject(owner.decodedUrl, owner.requestManager, ref remoteType);

                        // The not-found path records a zero-count completed item, the summary row
                        // and a target row, and marks the target as recorded.
                        if (obj == null || remoteType == 0)
                        {
                            owner.ExportConfig = null;
                            owner.errorCode = -700;

                            owner.lastResponse = a.ExportStrings.џ();
                            owner.statusDetail = a.ExportStrings.Ґ();

                            //No folders or items were exported for this target.
                            owner.targetCount = 0;
                            owner.WriteCompletedItem();
                            owner.AddOrUpdateItem(owner.ListRootUrl, owner.currentFolderPath, 0, 0, 0, 0);
                            owner.WriteSummaryRow();
                            owner.isTargetRecorded = true;

                            owner.lastResponse = a.ExportStrings.ґ();
                            owner.SaveReport();

                            Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.Ғ(), new object[] { remoteType.ToString(), owner.currentUrl });
                        }
                        else
                        {

                            // A site result replaces the owner's site, disposing the previous one
                            // first so it is not left open.
                            if (remoteType == RemoteObjectType.TaskRunner)
                            {
                                //Dispose the previous site before the new one is assigned.
                                if (owner.ExportLicense != null)
                                {
                                    owner.ExportLicense.Dispose();
                                    owner.ExportLicense = null;
                                }
                                owner.ExportLicense = (RemoteObjects.SiteNode)obj;
                            }
                            else
                            {
                                owner.ItemFilter = "";
                                owner.subStatusText = a.ExportStrings.ђ();
                                // Each branch takes the list from the object and the site from the
                                // list (or the object), and sets currentUrl. A cast that does not
                                // match the reported type throws InvalidCastException, which the
                                // outer catch logs.
                                if (remoteType == RemoteObjectType.ListItem)
                                {
                                    owner.ExportConfig = null;
                                    owner.ExportConfig = (RemoteObjects.DocumentEntry)obj;
                                    owner.ExportLicense = owner.ExportConfig.GetSite();
                                    owner.currentUrl = owner.ExportConfig.GetUrl();
                                }
                                else if (remoteType == RemoteObjectType.ListView)
                                {
                                    RemoteObjects.AttachmentItem remoteView = (RemoteObjects.AttachmentItem)obj;
                                    owner.ExportConfig = remoteView.GetList();
                                    owner.ExportLicense = owner.ExportConfig.GetSite();
                                    owner.currentUrl = owner.ExportConfig.GetUrl();
                                    owner.currentUrl = remoteView.GetUrl();
                                }
                                else if (remoteType == RemoteObjectType.List)
                                {
                                    RemoteObjects.ExportBatch remoteList = (RemoteObjects.ExportBatch)obj;
                                    owner.ExportConfig = remoteList.GetList();
                                    owner.ExportLicense = remoteList.GetSite();
                                    owner.currentUrl = remoteList.GetUrl();
                                }
                                else if (remoteType == RemoteObjectType.Files)
                                {
                                    RemoteObjects.ExportJob remoteFiles = (RemoteObjects.ExportJob)obj;
                                    owner.ExportConfig = remoteFiles.GetList();
                                    owner.ExportLicense = owner.ExportConfig.GetSite();
                                    owner.currentUrl = remoteFiles.GetUrl();
                                }
                            }

                            // With a list, columns are loaded and LastError is set to the list's
                            // URL. A later call for that same URL, or one containing it plus the
                            // suffix, then skips resolution and reuses this list.
                            if (owner.ExportConfig != null)
                            {
                                owner.LoadColumnSource(owner.ExportConfig, ref owner.columnCount, true);
                                owner.LastError = owner.ExportConfig.GetUrl();
                                // Filter queries are rebuilt only when at least one of the list,
                                // folder or item rule settings asks for export conditions.
                                if (owner.ExportSettings.ListRuleSettings.ApplyExportCondition || owner.ExportSettings.FolderRuleSettings.ApplyExportCondition || owner.ExportSettings.ItemRuleSettings.ApplyExportCondition)
                                {
                                    owner.ConditionText = "";
                                    owner.BuildFilterQuery(owner.ExportSettings.FolderMetadataRules);
                                    owner.BuildFilterQueryForVersion(owner.ExportSettings.ItemMetadataRules);
                                }

                                if (owner.ExportSettings.Metadata.LateMetadateFileCreation)
                                {
                                    owner.WriteListMetadata(owner.ExportConfig, "");
                                }
                            }
                            else
                            {
                                // Clearing LastError ensures the next call always resolves its URL
                                // again.
                                owner.LastError = string.Empty;

                                owner.errorCode = -700;
                                owner.lastResponse = a.ExportStrings.ғ();

                                owner.WriteCompletedItem();

                                //Create a default entry in the xml table.
                                owner.AddOrUpdateItem(owner.ListRootUrl, owner.currentFolderPath, 0, 0, 0, 0);
                                owner.WriteSummaryRow();

                                owner.lastResponse = a.ExportStrings.Җ();
                                owner.errorDetail = a.ExportStrings.җ();
                                owner.SaveReport();
                            }
                        }
                    }

                    // After resolving or reusing, a known list is searched and exported. Without a
                    // list, a known site is exported from its root web when that web has a
                    // non-empty id, and as a whole site tree otherwise.
                    if (owner.ExportConfig != null)
                    {
                        owner.EnsureDataColumns();

                        owner.SearchAndExport(String.Empty, remoteType, obj);
                    }
                    else if (owner.ExportLicense != null)
                    {
                        RemoteObjects.WebNode rootWeb = owner.ExportLicense.GetRootWeb();
                        if (rootWeb != null && !object.Equals(rootWeb.GetId(), Guid.Empty))
                        {
                            owner.ExportWebTree(rootWeb, owner.sourceFolderPath, ref displayName, ref targetName, fileName, true);
                        }
                        else
                        {
                            owner.ExportSiteTree(owner.ExportLicense, owner.sourceFolderPath, ref displayName, ref targetName, fileName, true);
                        }
                    }

                    return;
                }
                catch (Exception exp)
                {
                    // Errors are logged and not rethrown. The finally block still restores the
                    // folder path.
                    Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.Қ(), exp.Message);
                }
                finally
                {
                    owner.sourceFolderPath = savedFolderPath;
                }
            }
        }
    }

    internal partial class FileExportWorker : ExportTaskBase
    {
        /// <summary>
        /// Exports files from a network share path. It connects, exports, and always records the
        /// final status and report in its finally block.
        /// </summary>
        ListExporter owner;
        string connectionName;
        string connectionError;

        internal FileExportWorker(ListExporter parent)
        {
            connectionName = string.Empty;
            connectionError = string.Empty;
            owner = parent;
        }

        /// <summary>
        /// The URL's directory part becomes parentLocation, and output goes into a fixed-name
        /// subfolder of sourceFolderPath, which is created if missing.
        /// </summary>
        public void ExportSearchResult(String url)
        {
            try
            {
                owner.statusText = a.ExportStrings.ѕ();
                owner.detailText = a.ExportStrings.і();

                owner.parentLocation = Path.GetDirectoryName(url);
                owner.currentTarget = url;

                owner.currentFolderPath = owner.sourceFolderPath;

                owner.ExportToFile();

                owner.subStatusText = "";

                // Immediate flushing is turned off for the file export, unlike the list path.
                owner.TaskRunnerEventSource.SetImmediateFlush(false);

                owner.currentFolderPath = Path.Combine(owner.currentFolderPath, a.ExportStrings.ї());


                if (!Directory.Exists(owner.currentFolderPath))
                {
                    a.DirectoryHelper.CreateDirectory(owner.currentFolderPath);
                }

                // One fixed string in the URL is replaced by another, and the first five
                // characters are dropped before the URL is used to connect.
                url = url.Replace(a.ExportStrings.ј(), a.ExportStrings.ι());
                url = url.Remove(0, 5);
                string queryStringContent = String.Empty;

                // Only a successful connection leads to ExportPath. Otherwise a zero-count
                // completed item and a target entry are recorded with error code -7.
                if (ConnectToNetworkShare(url, ref queryStringContent))
                {
                    ExportPath(url);
                }
                else
                {
                    owner.errorCode = -7;
                    owner.targetCount = 0;
                    owner.WriteCompletedItem();
                    owner.lastResponse = a.ExportStrings.ш();
                    owner.statusDetail = a.ExportStrings.щ();

                    owner.AddOrUpdateItem(url, owner.currentFolderPath, 0, 0, 0, 0);
                    // statusDetail is cleared after the entry is recorded, so the SaveReport in
                    // the finally block writes an empty detail.
                    owner.statusDetail = string.Empty;
                }

            }
            catch (Exception exp)
            {
                // Any exception is recorded the same way as a failed connection, using the URL in
                // whatever state it had reached.
                owner.errorCode = -7;
                owner.targetCount = 0;
                owner.lastResponse = a.ExportStrings.ϊ();
                owner.WriteCompletedItem();

                owner.AddOrUpdateItem(url, owner.currentFolderPath, 0, 0, 0, 0);
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.љ(), exp.Message);
            }
            finally
            {

                // The connection is closed by name whatever happened, including when the
                // connection attempt failed.
                NetworkLogon.LogonProvider.CloseConnection(connectionName);

                if (owner.pendingActivity != null)
                {
                    owner.WriteFieldActivity();
                }

                // lastResponse is chosen from exportResult. Complete and Unknown give one text
                // when failureCount is above zero and another when it is zero; CouldntContinue
                // shares the failure text; the evaluation-limit and cancellation results have
                // their own texts. Any other value keeps the text set earlier.
                if (owner.exportResult == ListExporter.ExportResult.Complete || owner.exportResult == ListExporter.ExportResult.Unknown)
                {
                    if (owner.failureCount > 0)
                    {
                        owner.lastResponse = a.ExportStrings.б();
                    }
                    else
                    {
                        owner.lastResponse = a.ExportStrings.в();
                    }
                }
                else if (owner.exportResult == ListExporter.ExportResult.CouldntContinue)
                {
                    owner.lastResponse = a.ExportStrings.б();
                }
                else if (owner.exportResult == ListExporter.ExportResult.InCompleteByEvalLimit)
                {
                    owner.lastResponse = a.ExportStrings.г();
                }
                else if (owner.exportResult == ListExporter.ExportResult.InCompleteByCancellation)
                {
                    owner.lastResponse = a.ExportStrings.д();
                }
                // Progress is forced to 100, then the progress file, the summary row and the
                // report are written, in that order.
                owner.progressPercent = 100;
                owner.ExportToFile();

                owner.WriteSummaryRow();

                owner.SaveReport();

                // The active writer is closed and cleared only when its type matches
                // expectedWriterType. Both type fields are then reset to zero.
                if (owner.activeWriter != null && owner.activeWriterType == expectedWriterType)
                {
                    owner.activeWriter.Close();
                    owner.activeWriter = null;
                    owner.activeWriterType = 0;
                    expectedWriterType = 0;
                }
            }
        }
    }
}
}
