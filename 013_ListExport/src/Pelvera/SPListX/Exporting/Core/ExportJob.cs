/*
 * Runs one export job against a SharePoint site: it copies item and file properties into shared
 * fields, rewrites file metadata XML, and prepares a run's settings, report folders and default
 * filter rules. The constructor gives every field a starting value before the init calls run.
 * Start_ and End_ then set up view fields, search parameters, row totals, the metadata template,
 * report paths and rule filtering. Per file, PopulateItemState and PopulateFileDetails fill the
 * shared fields. ExportFileMetadata reads the fileName field, which PopulateFileDetails sets, so
 * the two must run in that order. AddDefaultMetadataRules and RemoveDefaultMetadataRules are meant
 * to be used as a pair.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Xml;
using System.IO;
using System.Text;
using System.Globalization;
using System.Net;
//External Dependencies
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.Search;

namespace Pelvera.SPListX.Exporting.Core
{
    public partial class ExportJob : BaseJob, Common.ISPJob, IExportJob
    {
        #region Fields

        /// <summary>
        /// Copies the properties of one list item into the shared item fields, so later steps can
        /// read them without going back to the item.
        /// </summary>
        private void PopulateItemState(Operations.ExportListItem objFileExportListItem)
        {
            // These fields are reset on every call. itemFileName, workspaceTitle, listId,
            // workspaceId, itemIdentifier and itemLocation are not reset, so a non-file item
            // leaves whatever values the previous item set. itemRowId is never filled here and
            // stays empty.
            fileExtension = "";
            itemCreatedDate = DateTime.Now;
            itemModifiedDate = DateTime.Now;
            itemUrl = string.Empty;
            itemFileUrl = string.Empty;
            itemCreatedBy = string.Empty;
            itemRowId = string.Empty;
            itemModifiedBy = string.Empty;

            try
            {
                // Only file items are read. For any other item the reset values above stay in
                // place.
                if (objFileExportListItem.IsFile())
                {
                    itemCreatedDate = objFileExportListItem.GetCreatedDate();
                    itemModifiedDate = objFileExportListItem.GetModifiedDate();
                    itemFileName = GetItemFileName(objFileExportListItem);
                    // Takes the text after the last dot. For "report.docx" LastIndexOf gives 6,
                    // the start is 7 and the length is 11 - 7 = 4, which yields "docx". A name
                    // with no dot gives index -1, so start 0 and the full length return the whole
                    // name.
                    fileExtension = itemFileName.Substring(itemFileName.LastIndexOf('.') + 1, itemFileName.Length - (itemFileName.LastIndexOf('.') + 1));
                    itemCreatedBy = objFileExportListItem.GetCreatedBy();
                    itemModifiedBy = objFileExportListItem.GetModifiedBy();
                    workspaceTitle = objFileExportListItem.GetListInfo().GetWebTitle();
                    listId = objFileExportListItem.GetListInfo().GetListId().ToString();
                    workspaceId = objFileExportListItem.GetListInfo().GetWebId().ToString();
                    itemIdentifier = objFileExportListItem.GetItemId();
                    // For items, itemLocation holds the parent folder's relative URL.
                    // PopulateFileDetails puts the root web URL in this same field.
                    itemLocation = objFileExportListItem.GetParentFolder().RelativeUrl;
                    itemUrl = objFileExportListItem.GetItemUrl();
                    itemFileUrl = objFileExportListItem.GetFileUrl();
                }
            }
            catch (Exception ex)
            {
                // If any getter throws, the fields set before the failure keep their new values
                // and the rest keep their reset values. The error is only logged.
                Logging.AssemblyLogger.GetInstance().WriteToLog(StringResources.LogSourceExportJob(), StringResources.LogItemState(), ex.Message);
            }
        }


        /// <summary>
        /// Counts the slashes in a path, which is the number of parts minus one. A null path gives
        /// 1.
        /// </summary>
        private int CalculateLevel(string Relativeurl)
        {
            int intLevel = 1;

            if (Relativeurl != null)
            {
                // Example: "/A/b.txt" splits into "", "A" and "b.txt", giving level 2. "A/b.txt"
                // gives 1, and an empty string gives one part, so 0.
                string[] str = Relativeurl.Split('/');

                intLevel = str.Length - 1;

            }
            return intLevel;
        }

        /// <summary>
        /// Fills the shared file fields from the event arguments of a file export operation.
        /// fileName set here is later used by ExportFileMetadata to name the metadata file.
        /// </summary>
        private void PopulateFileDetails(Operations.ExportOperationEventArgs objFileExportOperationEventArgs)
        {
            // fileExtension is shared with PopulateItemState and is cleared here, but it is not
            // refilled in this method.
            fileExtension = "";
            fileCreatedDate = DateTime.Now;
            fileModifiedDate = DateTime.Now;
            fileCreatedBy = string.Empty;
            fileName = string.Empty;
            fileModifiedBy = string.Empty;

            try
            {
                fileName = objFileExportOperationEventArgs.GetFileName();
                fileCreatedDate = objFileExportOperationEventArgs.GetCreatedDate();
                fileModifiedDate = objFileExportOperationEventArgs.GetModifiedDate();
                fileCreatedBy = objFileExportOperationEventArgs.GetCreatedBy();
                fileModifiedBy = objFileExportOperationEventArgs.GetModifiedBy();
                // Strips the list URL prefix from the file URL. For list URL L and file URL
                // L/A/b.txt this gives "/A/b.txt", whose level is 2.
                listPath = objFileExportOperationEventArgs.GetUrl().Remove(0, objFileExportOperationEventArgs.GetListInfo().GetUrl().Length);
                relativeParentUrl = objFileExportOperationEventArgs.RelativeUrl;
                // Here itemIdentifier gets the parent folder's relative URL, while
                // PopulateItemState stores the item id in it.
                itemIdentifier = objFileExportOperationEventArgs.GetParentFolder().RelativeUrl;
                workspaceTitle = objFileExportOperationEventArgs.GetListInfo().GetWebTitle();
                itemLocation = objFileExportOperationEventArgs.GetListInfo().GetRootWebUrl();
                // The level must be computed before the next line replaces listPath. It is taken
                // from the prefix-stripped URL, not from GetListPath.
                folderLevel = CalculateLevel(listPath);
                listPath = objFileExportOperationEventArgs.GetListPath();
                fileItemUrl = objFileExportOperationEventArgs.GetItemUrl();
                fileUrl = objFileExportOperationEventArgs.GetFileUrl();
            }
            catch (Exception ex)
            {
                // A failure leaves the fields set up to that point and is only logged, so the
                // caller continues with partly filled values.
                Logging.AssemblyLogger.GetInstance().WriteToLog(StringResources.LogSourceExportJob(), StringResources.LogFileDetails(), ex.Message);
            }
        }

        /// <summary>
        /// Pulls the metadata XML out of the operation's data, builds one set of key/value pairs
        /// per entry and passes each set to ExportMetadataToXml. It then saves the rewritten XML
        /// document as a metadata file named after fileName.
        /// </summary>
        private void ExportFileMetadata(Operations.ExportOperationEventArgs objFileExportOperationEventArgs, Guid gFileChunkID, string strExportFilePath)
        {
            try
            {
                Dictionary<string, string> keyValuePairs = new Dictionary<string, string>();
                // If the operation data does not contain the start marker, the method does
                // nothing.
                string strXMLData = objFileExportOperationEventArgs.GetOperationArguments()[StringResources.OperationDataKey()].ToString();

                if (strXMLData.Contains(StringResources.MetadataXmlStart()))
                {
                    // Cuts away everything before the start marker. It then removes the namespace
                    // and prefix text, so tag and attribute lookups below can use plain names.
                    string strXmlText = strXMLData.Substring(strXMLData.IndexOf(StringResources.MetadataXmlStart()));
                    strXmlText = strXmlText.Replace(StringResources.MetadataXmlNamespace(), "");
                    strXmlText = strXmlText.Replace(StringResources.MetadataXmlPrefix(), "");
                    if (strXmlText.Contains(StringResources.MetadataXmlEnd()))
                    {
                        // Cuts the text after the last end marker, keeping 21 characters counted
                        // from where that marker begins.
                        strXmlText = strXmlText.Substring(0, strXmlText.LastIndexOf(StringResources.MetadataXmlEnd()) + 21);
                    }


                    XmlDocument doc = new XmlDocument();
                    // With no resolver, LoadXml does not fetch external DTDs or entities that the
                    // text refers to.
                    doc.XmlResolver = null;
                    doc.LoadXml(strXmlText);
                    XmlElement root = doc.DocumentElement;
                    XmlNodeList xmlList;
                    XmlNode valueNode;

                    // The entries are read from the root's second child. If there is no such
                    // child, the null access throws, the outer catch logs it, and no file is
                    // written.
                    XmlNodeList info = root.ChildNodes.Item(1).ChildNodes;

                    // When metadata is written per file, a writer still open from an earlier file
                    // is closed and dropped, so this file's entries do not go through it. The same
                    // is done again after the loop.
                    if (ExportSettings.Metadata.CreateMetadataForEachFile && metadataWriter != null)
                    {
                        metadataWriter.Close();
                        metadataWriter = null;
                    }

                    foreach (XmlElement value in info)
                    {
                        // The path attribute is split on backslashes, and only its first and third
                        // parts are kept. "A\B\C" becomes "A\C". Fewer than three parts throws,
                        // which stops all remaining entries and the save.
                        string[] tmpstr = value.Attributes[StringResources.PathAttribute()].Value.ToString().Split('\\');
                        string strulr = tmpstr[0] + '\\' + tmpstr[2];
                        // The dictionary is cleared after each entry; a field whose title
                        // repeats one of these fixed keys, or another field's title, is skipped
                        // within the same entry.
                        keyValuePairs.Add(StringResources.FileNameKey(), value.Attributes[StringResources.NameAttribute()].Value);
                        // The four fixed keys are added first. Because Dictionary.Add throws on a
                        // repeated key, the dictionary must be empty at the start of each entry,
                        // which the Clear at the end of the loop ensures.
                        keyValuePairs.Add(StringResources.PathKey(), strulr);
                        // The modified time is reparsed through the list's date and time formats
                        // and its locale before being stored as text.
                        keyValuePairs.Add(StringResources.ModifiedKey(), GetCorrectedLocalDateTime(value.Attributes[StringResources.ModifiedKey()].Value, objFileExportOperationEventArgs).ToString());
                        keyValuePairs.Add(StringResources.CommentTag(), value.GetElementsByTagName(StringResources.CommentTag()).Item(0).InnerText);

                        xmlList = value.GetElementsByTagName(StringResources.FieldsTag());
                        valueNode = xmlList.Item(0);

                        foreach (XmlElement node in valueNode.ChildNodes)
                        {
                            XmlAttribute id = node.GetAttributeNode(StringResources.FieldIdAttribute());
                            // Each field is looked up by the GUID in its id attribute. An id that
                            // is not a valid GUID throws from the Guid constructor.
                            Operations.FieldEntry el = FieldManager.GetInstance().GetFieldEntry(new Guid(id.Value));

                            // Multi-value text is rewritten in place. The saved document therefore
                            // carries the reformatted values too, not only the key/value pairs.
                            if (node.InnerText.Contains(StringResources.LookupSeparator()))
                            {
                                node.InnerText = node.InnerText.Replace(StringResources.LookupSeparator(), StringResources.Separator());
                                // After the separator swap the text is split on ';' and only the
                                // odd-indexed parts (1, 3, 5, ...) are kept. With parts p0..p3, p1
                                // and p3 are joined through MultiValueFormat, and any leading ';'
                                // is then trimmed.
                                string[] parts = node.InnerText.Split(';');

                                int index = 1;
                                int count = parts.Length;
                                string FormattedMultipleChoiceText = string.Empty;
                                while (index < count)
                                {
                                    FormattedMultipleChoiceText = string.Format(StringResources.MultiValueFormat(), FormattedMultipleChoiceText, parts[index]);
                                    index += 2;
                                }
                                node.InnerText = FormattedMultipleChoiceText.TrimStart(';');
                            }
                            if (!keyValuePairs.ContainsKey(el.GetTitle())) keyValuePairs.Add(el.GetTitle(), node.InnerText);

                        }

                        // Each entry is handed over with its own key/value set and the same chunk
                        // id and export path. The set is then cleared for the next entry.
                        ExportMetadataToXml(objFileExportOperationEventArgs.GetListInfo(), objFileExportOperationEventArgs.GetOperationArguments(), objFileExportOperationEventArgs.GetUrl(), strExportFilePath, gFileChunkID, keyValuePairs);
                        keyValuePairs.Clear();
                    }
                    if (ExportSettings.Metadata.CreateMetadataForEachFile && metadataWriter != null)
                    {
                        metadataWriter.Close();
                        metadataWriter = null;
                    }

                    // The metadata file is named from the export path and the fileName field,
                    // which comes from the last PopulateFileDetails call.
                    string strMetadataFilePath = String.Format(StringResources.MetadataFilePathFormat(), ExportSettings.Metadata.MetadataFileExportPath, fileName);

                    // When masking is on and that name already exists, the name is replaced by the
                    // one GetBarcodeFileName maps for this file.
                    if (Storage.FileStore.Exists(strMetadataFilePath) && ExportSettings.FileOptions.FileMaskingOption)
                    {
                        String strExportFileMapped = GetBarcodeFileName(objFileExportOperationEventArgs, strMetadataFilePath);
                        strMetadataFilePath = String.Format(StringResources.MetadataFilePathFormat(), ExportSettings.Metadata.MetadataFileExportPath, strExportFileMapped);
                    }

                    // The file is written only if it does not exist yet or overwriting is allowed.
                    // Otherwise an existing file is left as it is.
                    if (!Storage.FileStore.Exists(strMetadataFilePath) || ExportSettings.FileOptions.FileOverWriteOption)
                    {
                        // Opens the file with append set to false and UTF-8 encoding, and saves
                        // the document after the namespace and prefix were removed and the values
                        // were reformatted.
                        using (StreamWriter writer = Storage.FileStore.CreateWriter(strMetadataFilePath, false, System.Text.Encoding.UTF8))
                        {
                            doc.Save(writer);
                            writer.Flush();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.AssemblyLogger.GetInstance().WriteToLog(StringResources.LogSourceExportJob(), StringResources.LogFileMetadata(), ex.Message);
            }
        }

        /// <summary>
        /// Parses a time string with the list's own date and time formats, rebuilds it as a
        /// day-month-year text with a month name, and parses that again in the list's locale,
        /// treating it as universal time. On any failure it returns DateTime.Now.
        /// </summary>
        private DateTime GetCorrectedLocalDateTime(string strTime, Operations.ExportOperationEventArgs objFileExportOperationEventArgs)
        {

            DateTime result = DateTime.Now;

            try
            {

                // The invariant-culture parse is used only when the combined format string trims
                // to empty. Otherwise ParseExact requires an exact match, and a mismatch throws
                // and falls through to the log with DateTime.Now returned.
                if (string.IsNullOrEmpty((objFileExportOperationEventArgs.GetListInfo().GetDateFormat().ToString() + StringResources.Separator() + objFileExportOperationEventArgs.GetListInfo().GetTimeFormat().ToString()).Trim()))
                {
                    result = DateTime.Parse(strTime, System.Globalization.CultureInfo.InvariantCulture);
                }
                else
                {
                    result = DateTime.ParseExact(strTime, objFileExportOperationEventArgs.GetListInfo().GetDateFormat().ToString() + StringResources.Separator() + objFileExportOperationEventArgs.GetListInfo().GetTimeFormat().ToString(), CultureInfo.InvariantCulture);
                }


                // Slot 0 is empty so that Month, which runs from 1 to 12, indexes the name
                // directly.
                string[] lstMonthsName = new string[] { "", StringResources.MonthJanuary(), StringResources.MonthFebruary(), StringResources.MonthMarch(), StringResources.MonthApril(), StringResources.MonthMay(), StringResources.MonthJune(), StringResources.MonthJuly(), StringResources.MonthAugust(), StringResources.MonthSeptember(), StringResources.MonthOctober(), StringResources.MonthNovember(), StringResources.MonthDecember() };

                strTime = result.ToString(StringResources.DayFormat()) + StringResources.Separator() + lstMonthsName[result.Month] + StringResources.Separator() + result.ToString(StringResources.YearFormat()) + StringResources.Separator() + result.ToString(StringResources.HourFormat()) + StringResources.TimeSeparator() + result.ToString(StringResources.MinuteFormat()) + StringResources.TimeSeparator() + result.ToString(StringResources.SecondFormat()) + StringResources.TimeSuffix();

                // The culture comes from the list's locale id, with user overrides turned off so
                // that machine settings do not change the parse.
                CultureInfo enUsCi = new CultureInfo(objFileExportOperationEventArgs.GetListInfo().GetLocaleId(), false);
                // When the rebuilt string cannot be parsed, the value parsed above is kept.
                DateTime parsedLocal;
                // AssumeUniversal reads the rebuilt text as UTC, and the parse returns it
                // converted to local time.
                if (DateTime.TryParse(strTime, enUsCi, DateTimeStyles.AssumeUniversal, out parsedLocal)) result = parsedLocal;
            }
            catch (Exception ex)
            {
                Logging.AssemblyLogger.GetInstance().WriteToLog(StringResources.LogSourceExportJob(), StringResources.LogCorrectedDateTime(), ex.Message);
            }
            return result;
        }

        #endregion
        /// <summary>
        /// Gives every field a defined starting value, then stores the CSV and XLS flags and the
        /// process id. The init calls run last, after all fields are set.
        /// </summary>
        public ExportJob(string strUrl, string strUsername, string strPassword, System.Net.ICredentials objCredentials, SPAuthenticationMode objAuthenticationMode, bool isCSVExport, bool isXLSExport, string strProcessId)
            : base(strUrl, strUsername, strPassword, objCredentials, objAuthenticationMode)
        {
            jobName = string.Empty;
            fileName = string.Empty;
            itemFileName = string.Empty;
            itemCreatedDate = DateTime.Now;
            itemModifiedDate = DateTime.Now;
            fileCreatedDate = DateTime.Now;
            fileModifiedDate = DateTime.Now;
            fileCreatedBy = string.Empty;
            fileUrl = string.Empty;
            fileItemUrl = string.Empty;
            itemUrl = string.Empty;
            itemFileUrl = string.Empty;
            itemCreatedBy = string.Empty;
            fileExtension = string.Empty;
            listId = string.Empty;
            workspaceId = string.Empty;
            listPath = string.Empty;
            itemLocation = string.Empty;
            relativeParentUrl = string.Empty;
            itemIdentifier = string.Empty;
            workspaceTitle = string.Empty;
            fileModifiedBy = string.Empty;
            itemModifiedBy = string.Empty;
            itemRowId = string.Empty;
            listTitle = string.Empty;
            listUrl = string.Empty;
            webUrl = string.Empty;
            webTitle = string.Empty;
            siteCollectionUrl = string.Empty;
            reportFileName = "";
            fieldTable = new System.Data.DataTable();
            isFirstItem = true;
            currentSheetName = string.Empty;
            currentFolderPath = string.Empty;
            currentFilePath = string.Empty;
            currentListPath = string.Empty;
            localsTable = new System.Data.DataTable();
            metadataTemplateManager = new Model.TemplateManager();
            metadataTemplateName = string.Empty;
            moduleLogName = "";
            batchFileName = "";
            batchSheetName = "";
            // processId is set empty here and then replaced by strProcessId further down.
            processId = "";
            // New sheets start with a column width and row height of 15.
            defaultColumnWidth = 15;
            defaultRowHeight = 15;
            startTimeText = string.Empty;
            endTimeText = string.Empty;
            startTime = DateTime.Now;
            endTime = DateTime.Now;
            lastUpdateTime = DateTime.Now;
            userName = string.Empty;
            domainName = string.Empty;
            resolveUsers = true;
            exportedFiles = new List<string>();
            skippedFiles = new List<string>();
            failedFiles = new List<string>();
            adSettings = new Model.ADSettings();
            logBuilder = new StringBuilder();
            versionDates = new Dictionary<string, List<DateTime>>();
            exportedFolders = new List<string>();
            searchServiceType = SearchServiceType.Microsoft_SharePoint_Search;
            searchQuery = string.Empty;
            exportSummary = new Common.ExportSummary();
            currentListName = string.Empty;
            currentViewName = string.Empty;
            sheetName = "";
            listTemplate = string.Empty;
            listBaseType = string.Empty;
            includeSubfolders = true;
            listViews = new List<Model.ListViewInformation>();
            viewFields = "";
            dateFormat = StringResources.DefaultDateFormat();
            // Item numbering starts at 1.
            itemSequence = 1L;
            lastError = string.Empty;
            continueExport = true;
            this.isCsvExport = isCSVExport;
            this.isXlsExport = isXLSExport;
            this.processId = strProcessId;
            exportStateHolder = new Common.ExportStateHolder();

            // Runtime setup happens before InitProperties and InitMetadataProperties, which run in
            // that order.
            Runtime.RuntimeManager.Initialize();

            InitProperties();
            InitMetadataProperties();
        }


        #region Methods

        /// <summary>
        /// Left empty, so no formatting is applied for documents.
        /// </summary>
        internal override void ApplyPublicFormattingsForDocument_()
        {
        }

        /// <summary>
        /// Prepares a run: it resets the index counter, then applies public properties, view fields
        /// and search parameters. It always returns true.
        /// </summary>
        internal override bool Start_()
        {
            indexCount = 0;
            InitPublicProperties();
            ApplyListViewFields();
            ApplySearchParameters();

            // Both rule flags are forced on. Unless other code clears them later, this makes the
            // rule check in End_ call ApplyRestrictedResults.
            this.ExportSettings.FolderRuleSettings.ApplyExportCondition = true;
            this.ExportSettings.ItemRuleSettings.ApplyExportCondition = true;

            return true;
        }

        /// <summary>
        /// Finishes setup before rows are processed: log and sheet names, row totals, the metadata
        /// template, report folders, the metadata manager, rule filtering and progress values. It
        /// always returns true.
        /// </summary>
        internal override bool End_()
        {
            // && binds tighter than ||. The branch is therefore taken for a batch export that has
            // a batch file name, or whenever a batch sheet name is set, whatever the export type.
            if (exportType == StringResources.ExportTypeBatch() && ExportSettings.BatchOptions.BatchFileName != "" || ExportSettings.BatchOptions.BatchSheetName != "")
            {
                if (this.exportType == StringResources.ExportTypeBatch())
                {
                    SetDefaultSheetNames();
                }
                else if (this.exportType == StringResources.ExportTypeSearch() && (int)ExportSettings.SearchOptions.SearchBy == 0)
                {
                    moduleLogName = StringResources.SearchMetadataLogName();
                }
                else
                {
                    moduleLogName = StringResources.ExportLogName();
                }
            }
            else if (this.exportType == StringResources.ExportTypeSearch() && (int)ExportSettings.SearchOptions.SearchBy == 0)
            {
                SetDefaultSheetNames();
                moduleLogName = StringResources.SearchMetadataLogName();
            }

            ApplyListViewFields();
            ApplySearchParameters();
            // rowCount starts at -1 and totalRowCount is taken fresh. In browse-mode search the
            // rows come from the search items, and otherwise from the export items.
            rowCount = -1L;
            if (ExportSettings.GetExportType() == StringResources.ExportTypeSearch() && ExportSettings.SearchOptions.SearchBy == Model.SearchOptions.SearchOptionsType.BrowseMode)
                totalRowCount = ExportSettings.SearchItems.GetTotalRowCount();
            else
                totalRowCount = ExportSettings.ExportItems.GetTotalRowCount();

            // The metadata template is loaded only when the metadata file option is on and both
            // the template folder and the template file exist under the application path.
            // Otherwise the empty TemplateManager from the constructor stays.
            if (ExportSettings.Metadata.CreateMetadataFile && System.IO.Directory.Exists(Common.ConfigSetup.GetApplicationPath() + StringResources.MetadataTemplateFolder())
                && System.IO.File.Exists(Common.ConfigSetup.GetApplicationPath() + StringResources.MetadataTemplateFile())
                )
            {
                metadataTemplateManager = Common.XmlSerializerHelper<Model.TemplateManager>.Deserialize(Common.ConfigSetup.GetApplicationPath() + StringResources.MetadataTemplateFile());
            }
            // Report folders and logs are set up before the metadata manager is created.
            InitializeReportPaths();
            EnsureMetadataManager();

            if (ExportSettings.ListRuleSettings.ApplyExportCondition || this.ExportSettings.FolderRuleSettings.ApplyExportCondition || this.ExportSettings.ItemRuleSettings.ApplyExportCondition)
            {
                ApplyRestrictedResults();
            }

            // Gives the percentage for one row. For example, 200 rows give 1 / 200 * 100 = 0.5.
            processingFraction = 1d / totalRowCount * 100d;
            progressStep = 1d;
            progressMaximum = 0d;
            return true;
        }

        /// <summary>
        /// Builds the report folder and log paths under the reports path, creates the folder if it
        /// is missing, and then sets up export folders, settings, the metadata file and any
        /// existing export log.
        /// </summary>
        internal void InitializeReportPaths()
        {
            try
            {
                string strReportsPath = Common.ConfigSetup.GetReportsPath();
                reportFolderPath = string.Concat(strReportsPath, StringResources.PathSeparator(), exportFolderName);
                // The log file names are appended directly to reportFolderPath, with no separator
                // added here.
                exportLogPath = string.Concat(reportFolderPath, StringResources.ExportLogFileName());
                errorLogPath = string.Concat(reportFolderPath, StringResources.ErrorLogFileName());
                if (!Storage.FolderStore.Exists(reportFolderPath))
                {
                    Storage.FolderStore.Create(reportFolderPath);
                }

                CreateExportFolders();
                WriteExportSettings();

                if (ExportSettings.Metadata.AppendMetadataFile || ExportSettings.Metadata.OverwriteMetadataFile)
                {
                    // The metadata file is prepared only when appending to it or overwriting it is
                    // turned on.
                    PrepareMetadataFile();
                }

                // An export log left by an earlier run in this folder is loaded back.
                if (Storage.FileStore.Exists(exportLogPath))
                {
                    LoadExportLog(exportLogPath);
                }
            }
            catch (Exception ex)
            {
                // A failure at any step skips the steps after it and is only logged.
                Logging.AssemblyLogger.GetInstance().WriteToLog(StringResources.LogSourceExportSetup(), StringResources.LogReportPaths(), ex.Message);
            }
        }

        /// <summary>
        /// Creates the metadata manager once. Later calls keep the existing instance.
        /// </summary>
        internal void EnsureMetadataManager()
        {
            if (metadataManager == null)
            {
                CreateMetadataManager();
            }
        }

        /// <summary>
        /// Appends one default folder rule and one default item rule and registers their field
        /// name. When a rule list is empty, the rule uses the plain name and no join. When it
        /// already has rules, the rule uses the appended name and RuleJoin, so it combines with the
        /// rules already there.
        /// </summary>
        private void AddDefaultMetadataRules()
        {
            Model.ExportRules objFolderRule = null;
            Model.MetadataSubRules objFolderSubRule = null;
            Model.ExportRules objItemRule = null;
            Model.MetadataSubRules objItemSubRule = null;
            try
            {
                if (ExportSettings.FolderMetadataRules.Count == 0)
                {
                    // ExportIfRuleSatisfied is set only when the folder list was empty.
                    // ApplyExportCondition is set in both branches.
                    ExportSettings.FolderRuleSettings.ApplyExportCondition = true;
                    ExportSettings.FolderRuleSettings.ExportIfRuleSatisfied = true;
                    objFolderRule = new Model.ExportRules(StringResources.FolderRuleName(), string.Empty);
                    objFolderSubRule = new Model.MetadataSubRules(StringResources.RuleFieldName(), string.Empty, StringResources.RuleOperator(), StringResources.FolderRuleValue(), StringResources.RuleFieldType(), string.Empty);
                }
                else
                {
                    ExportSettings.FolderRuleSettings.ApplyExportCondition = true;
                    objFolderRule = new Model.ExportRules(StringResources.FolderRuleNameAppended(), string.Empty);
                    objFolderSubRule = new Model.MetadataSubRules(StringResources.RuleFieldName(), string.Empty, StringResources.RuleOperator(), StringResources.FolderRuleValue(), StringResources.RuleFieldType(), StringResources.RuleJoin());
                }

                objFolderRule.SubRules = objFolderSubRule;
                ExportSettings.FolderMetadataRules.Add(objFolderRule);

                // For items, ApplyExportCondition is turned on only when the item list was empty.
                if (ExportSettings.ItemMetadataRules.Count == 0)
                {
                    ExportSettings.ItemRuleSettings.ApplyExportCondition = true;
                    objItemRule = new Model.ExportRules(StringResources.ItemRuleName(), string.Empty);
                    objItemSubRule = new Model.MetadataSubRules(StringResources.RuleFieldName(), string.Empty, StringResources.RuleOperator(), StringResources.ItemRuleValue(), StringResources.RuleFieldType(), string.Empty);
                }
                else
                {
                    objItemRule = new Model.ExportRules(StringResources.ItemRuleNameAppended(), string.Empty);
                    objItemSubRule = new Model.MetadataSubRules(StringResources.RuleFieldName(), string.Empty, StringResources.RuleOperator(), StringResources.ItemRuleValue(), StringResources.RuleFieldType(), StringResources.RuleJoin());
                }

                objItemRule.SubRules = objItemSubRule;
                ExportSettings.ItemMetadataRules.Add(objItemRule);
                // Nothing here checks for an earlier default rule or field name, so each call adds
                // another set.
                ExportSettings.FieldNameCollection.Add(new Model.FieldNameCollection(StringResources.RuleFieldName(), StringResources.RuleFieldType()));
            }
            catch (Exception ex)
            {
                Logging.AssemblyLogger.GetInstance().WriteToLog(StringResources.LogSourceExportSetup(), StringResources.LogAddMetadataRules(), ex.Message);
            }
        }

        /// <summary>
        /// Undoes AddDefaultMetadataRules. A count of exactly 1 is taken to mean the default rule
        /// was added to an empty list, so the plain name is searched for; any other count uses the
        /// appended name.
        /// </summary>
        private void RemoveDefaultMetadataRules()
        {
            Model.ExportRules objFolderRule, objItemRule;
            ExportJob.RuleMatcher matcher = new ExportJob.RuleMatcher();
            matcher.FolderRule = null;
            matcher.ItemRule = null;
            try
            {
                if (ExportSettings.FolderMetadataRules.Count == 1)
                {
                    matcher.FolderRule = new Model.ExportRules(StringResources.FolderRuleName(), string.Empty);
                    new Model.MetadataSubRules(StringResources.RuleFieldName(), string.Empty, StringResources.RuleOperator(), StringResources.FolderRuleValue(), StringResources.RuleFieldType(), string.Empty);
                }
                else
                {
                    matcher.FolderRule = new Model.ExportRules(StringResources.FolderRuleNameAppended(), string.Empty);
                    new Model.MetadataSubRules(StringResources.RuleFieldName(), string.Empty, StringResources.RuleOperator(), StringResources.FolderRuleValue(), StringResources.RuleFieldType(), StringResources.RuleJoin());
                }

                // Only the first rule that the matcher's folder predicate accepts is removed. If
                // none matches, the list is left unchanged.
                objFolderRule = ExportSettings.FolderMetadataRules.Find(new Predicate<Model.ExportRules>(matcher.MatchesFolderRule));
                if (objFolderRule != null)
                {
                    ExportSettings.FolderMetadataRules.Remove(objFolderRule);
                }

                if (ExportSettings.ItemMetadataRules.Count == 1)
                {
                    matcher.ItemRule = new Model.ExportRules(StringResources.ItemRuleName(), string.Empty);
                    new Model.MetadataSubRules(StringResources.RuleFieldName(), string.Empty, StringResources.RuleOperator(), StringResources.ItemRuleValue(), StringResources.RuleFieldType(), string.Empty);
                }
                else
                {
                    matcher.ItemRule = new Model.ExportRules(StringResources.ItemRuleNameAppended(), string.Empty);
                    new Model.MetadataSubRules(StringResources.RuleFieldName(), string.Empty, StringResources.RuleOperator(), StringResources.ItemRuleValue(), StringResources.RuleFieldType(), StringResources.RuleJoin());
                }

                // The item rule is found and removed the same way, using the item predicate.
                objItemRule = ExportSettings.ItemMetadataRules.Find(new Predicate<Model.ExportRules>(matcher.MatchesItemRule));
                if (objItemRule != null)
                {
                    ExportSettings.ItemMetadataRules.Remove(objItemRule);
                }

                // Removal uses a new instance, so whether an entry is removed depends on how
                // FieldNameCollection compares for equality.
                ExportSettings.FieldNameCollection.Remove(new Model.FieldNameCollection(StringResources.RuleFieldName(), StringResources.RuleFieldType()));
            }
            catch (Exception ex)
            {
                // A failure stops the remaining removals and is only logged.
                Logging.AssemblyLogger.GetInstance().WriteToLog(StringResources.LogSourceExportSetup(), StringResources.LogRemoveMetadataRules(), ex.Message);
            }
        }

        #endregion
    }
}
