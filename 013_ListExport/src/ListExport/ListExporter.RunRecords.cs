/*
 * Keeps the export run's tracking records in in-memory DataTables, writes those tables out as XML
 * log files, and turns relative date-range export rules into filter text with concrete dates.
 * SaveListRecord fills the item, metadata, version, permission and attribute tables for one source
 * object, and SaveXmlFile writes _TrackingLogDs to disk. CreateTables builds _LogDs with the
 * summary table _DataTable and the history table _HistoryLogDs, which SaveSummaryRow and
 * SaveDataSetFile then fill, so it has to run before them. LoadRuleTables creates _dtCondition and
 * drives three rule builders, which store their joined text in _strFilter, _strFolderFilter and
 * _strItemFilter. Most methods catch failures and write them to the error log instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Data;
using System.Text;
using System.IO;

using Pelvera.SPListX.Exporting.Model;
using static Pelvera.SPListX.Exporting.Model.MetadataOptions;

namespace ListExport
{
	public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
	{
		//<summary> 
        //To track the completed and failed source object 
        //</summary> 
        private void SaveListRecord(RemoteSiteModel.ExportContext pObj)
        {
            // Records one source object in the tracking tables, keyed by its full URL. The first
            // call for a URL adds the item row plus its metadata, version, permission and
            // missing-field rows. A later call for the same URL rewrites only the item row, so the
            // child rows from the first call stay as they were. Any exception is caught and
            // logged, and the caller gets no sign of it.
            try
            {
                // Rows.Find searches the primary key of _ItemTable using the full URL, and a null
                // result means the URL has not been recorded yet. The values of the new row below
                // are matched to the table's columns by position, so their order must follow the
                // column order of _ItemTable.
                DataRow dr = _ItemTable.Rows.Find(pObj.GetFullUrl());

                if (dr == null)
                {
                    // Add Item In DataTable
                    _ItemTable.Rows.Add(new object[]{
                        pObj.GetFullUrl(),
                        pObj.__n9adad7cd7c18e76640cc5020(),
                        pObj.__ne8c9393ff2519c6b3e0ef511(),
                        pObj.rlHaW(), // Add Status
                        pObj.__n1c5b1d8e326d96069b1abf1a(), // Add Error
                        true,
                        _ReadStatus,
                        pObj.__n44743630dc4ac83e8f128480(),
                        pObj.gZyGOZ() // Add Step Action
                    });

                    //To Track Metadata properties
                    if (ExportSettings.Metadata.ExportMetadataColumns != ExportMetadataColumnsOptions.DoNotExport)
                    {
                        // Holds the column looked up for each selected name. It starts as null and
                        // is overwritten on every pass of the loop below.
                        ColumnDefinition objMetadataUnit = null;
                        // With ExportSelected, only the names in ColumnList.bpc are recorded. Any
                        // other option that is not DoNotExport records every column in
                        // ColumnList.bpb.
                        if (ExportSettings.Metadata.ExportMetadataColumns == ExportMetadataColumnsOptions.ExportSelected)
                        {
                            // Each key of ColumnList.bpc yields exactly one metadata row, whether
                            // or not a column is stored for it.
                            foreach (string strName in ColumnList.bpc.Keys)
                            {
                                objMetadataUnit = ColumnList.bpc[strName];
                                // A key mapped to null still gets a row. That row keeps the key as
                                // its name, takes the text from StringTable.ReadText2532() in the
                                // type column and gets false as its last flag, while found columns
                                // get true.
                                if (objMetadataUnit == null)
                                {
                                    _MetaDataTable.Rows.Add(new object[]{
                                        pObj.GetFullUrl(), 
                                        strName, 
                                        StringTable.ReadText2532(), 
                                        false
                                    }); 
                                }
                                else
                                {
                                    // For a stored column the name comes from BYp5WZ() rather than
                                    // from the dictionary key, so the recorded name can differ
                                    // from the key.
                                    _MetaDataTable.Rows.Add(new object[]{
                                        pObj.GetFullUrl(), 
                                        objMetadataUnit.BYp5WZ(), 
                                        objMetadataUnit.GetFieldTypeName(), 
                                        true
                                    }); 
                                }
                            }
                        }
                        else
                        {
                            // No selection applies here, so every column in ColumnList.bpb is
                            // recorded with the flag set to true.
                            foreach (ColumnDefinition objMetadataUnit1 in ColumnList.bpb)
                            {
                                _MetaDataTable.Rows.Add(new object[]{
                                    pObj.GetFullUrl(), 
                                    objMetadataUnit1.BYp5WZ(), 
                                    objMetadataUnit1.GetFieldTypeName(), 
                                    true
                                });
                            }
                        }
                    }
                    //To Track Version History
                    bool isLastVersion = true;
                    // isLastVersion is true only for the first entry returned by GetContentTypes()
                    // and false for every entry after it. With three entries the rows get true,
                    // false, false. An empty sequence adds no version rows at all.
                    foreach (RemoteSiteModel.ContentTypeInfo versionHistoryUnit in pObj.GetContentTypes())
                    {
                        _VerHistoryTable.Rows.Add(new object[]{
                                    pObj.GetFullUrl(), 
                                    versionHistoryUnit.__ne4a280d20f0fb19bff4121a7, 
                                    isLastVersion
                        });
                        isLastVersion = false;
                    }
                    //To Track Permissions
                    foreach (ColumnDefinition objPermissionUnit in pObj.GetListFields())
                    {
                        // Adds one row per field returned by GetListFields(), holding the field's
                        // display name and type name. Duplicate fields give duplicate rows.
                        _PermissionTable.Rows.Add(new object[]{
                                    pObj.GetFullUrl(), 
                                    objPermissionUnit.GetDisplayName(), 
                                    objPermissionUnit.GetFieldTypeName()
                        });
                    }
                    // When the list rule has an export condition, every configured field that is
                    // not found among the item's fields is added to _AttrListTable with the text
                    // from StringTable.ReadText2542().
                    if (ExportSettings.ListRuleSettings.ApplyExportCondition)
                    {
                        foreach (FieldNameCollection fDisplayName in ExportSettings.FieldNameCollection)
                        {
                            bool isPresent = false;
                            // The lookup runs over the fields of _CurrentItem, and the loop does
                            // not stop at the first match. isPresent only ever goes from false to
                            // true.
                            foreach (ColumnDefinition objPermissionUnit in _CurrentItem.GetListFields())
                            {
                                // The comparison ignores case under the invariant culture, so a
                                // configured name Title matches a field shown as TITLE.
                                if (string.Equals(objPermissionUnit.GetDisplayName(), fDisplayName.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                                    isPresent = true;
                            }
                            if (!isPresent)
                            {
                                _AttrListTable.Rows.Add(new object[]{
                                pObj.GetFullUrl(), 
                                fDisplayName.DisplayName,
                                fDisplayName.FieldType,
                                StringTable.ReadText2542()
                                });
                            }
                        }
                    }
                    // AcceptChanges commits the new rows in all five tables, so none are left in
                    // the Added state. If an exception is thrown earlier, these calls are skipped
                    // and the rows already added in this call stay in the tables uncommitted.
                    _ItemTable.AcceptChanges();
                    _MetaDataTable.AcceptChanges();
                    _VerHistoryTable.AcceptChanges();
                    _PermissionTable.AcceptChanges();
                    _AttrListTable.AcceptChanges();
                    dr = null;

                }
                else
                {
                    // Modify Item In DataTable
                    dr.ItemArray = new object[]{
                        pObj.GetFullUrl(),
                        pObj.__n9adad7cd7c18e76640cc5020(),
                        pObj.__ne8c9393ff2519c6b3e0ef511(),
                        pObj.rlHaW(), // Update Status
                        pObj.__n1c5b1d8e326d96069b1abf1a(), // Update Error
                        true,
                        _ReadStatus
                    };
                    // The update above supplies only the first seven of the nine values used on
                    // insert. The metadata, version, permission and attribute tables are not
                    // touched on this path.
                    _ItemTable.AcceptChanges();
                    dr = null;
                }
            }
            catch (System.Exception ex)
            {
			// Only the exception message is logged, and the record may be partly written at this
			// point.
			Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText2552(), ex.Message);
            }
        }


        /// <summary>
        /// Writes the whole _TrackingLogDs as XML to a file in strExportLogPath whose name comes
        /// from StringTable.ReadText2502().
        /// </summary>
        private void SaveXmlFile()
        {
            XmlTextWriter objXmlWriter = null;
            try
            {
				// The path is built by plain concatenation, so strExportLogPath and the name from
				// ReadText2502() must join into a valid path without any separator being added.
				// The writer uses Encoding.Unicode, which is UTF-16, and replaces an existing file
				// of that name.
				objXmlWriter = new XmlTextWriter(strExportLogPath + StringTable.ReadText2502(), System.Text.Encoding.Unicode);
                // WriteXml with no mode writes the current row values of every table in
                // _TrackingLogDs, without an inline schema.
                _TrackingLogDs.WriteXml(objXmlWriter);
            }
            catch (System.Exception ex)
            {
			Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText2512(), StringTable.ReadText2522(), ex.Message);
            }
            finally
            {
                // The finally block flushes and closes the writer even when WriteXml failed, which
                // releases the file. If the constructor itself threw, the writer is still null and
                // nothing is closed.
                if (objXmlWriter != null)
                {
                    objXmlWriter.Flush();
                    objXmlWriter.Close();
                    objXmlWriter = null;
                }
            }
        }

        /// <summary>
        /// Builds _LogDs with two tables. It must run before SaveSummaryRow and SaveDataSetFile,
        /// which add rows to those tables and would otherwise fail on null fields and only log the
        /// error. Calling it again replaces both tables with new empty ones.
        /// </summary>
        private void CreateTables()
        {
            // The DataSet name, taken from StringTable.ReadText2242(), becomes the root element
            // when _LogDs is written as XML.
            _LogDs = new DataSet(StringTable.ReadText2242());

            // The summary table has five columns, an Int32 followed by four strings, all written
            // as XML attributes. SaveSummaryRow fills them by position in this order.
            _DataTable = new DataTable(StringTable.ReadText2252());
			_DataTable.Columns.Add(new DataColumn(StringTable.ReadText2262(), typeof(Int32), "", MappingType.Attribute));
			_DataTable.Columns.Add(new DataColumn(StringTable.ReadText2272(), typeof(String), "", MappingType.Attribute));
			_DataTable.Columns.Add(new DataColumn(StringTable.ReadText2282(), typeof(String), "", MappingType.Attribute));
			_DataTable.Columns.Add(new DataColumn(StringTable.ReadText2292(), typeof(String), "", MappingType.Attribute));
			_DataTable.Columns.Add(new DataColumn(StringTable.ReadText2302(), typeof(String), "", MappingType.Attribute));
          

            // The history table has twenty-four columns, and SaveDataSetFile passes its values in
            // exactly this order. A column added, removed or moved here must be matched there.
            _HistoryLogDs = new DataTable(StringTable.ReadText2312());
            _HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText410(), typeof(String), "", MappingType.Attribute));
            _HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2322(), typeof(String), "", MappingType.Attribute));
            _HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText419(), typeof(String), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2332(), typeof(String), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.Б(), typeof(String), "", MappingType.Attribute));
			// This column holds a List of ListViewInformation and is the only column of the
			// history table mapped as an XML element. All the others are attributes.
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2342(), typeof(List<ListViewInformation>), "", MappingType.Element));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2352(), typeof(Double), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2362(), typeof(Double), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2372(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2382(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2392(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText416(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2402(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2412(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2422(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2432(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2442(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2452(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2462(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2472(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText424(), typeof(String), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2482(), typeof(String), "", MappingType.Attribute));
            _HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText2492(), typeof(Int32), "", MappingType.Attribute));
			_HistoryLogDs.Columns.Add(new DataColumn(StringTable.ReadText0162(), typeof(String), "", MappingType.Attribute));            

            // Because both tables are in _LogDs, SaveDataSetFile writes them together in one XML
            // document.
            _LogDs.Tables.Add(_DataTable);
            _LogDs.Tables.Add(_HistoryLogDs);
        }

        /// <summary>
        /// Keeps one summary row in _DataTable through _DttRow. The first call adds the row and
        /// stores it in _DttRow, and later calls overwrite that same row with the current id,
        /// start, end, message and error values.
        /// </summary>
        private void SaveSummaryRow()
        {
            try
            {
                if (_DttRow == null)
                {
                    _DttRow = _DataTable.Rows.Add(new object[]{
                        _NextLogId,
                        _dtStart,
                        _dtEnd,
                        _strMsg,
                        _strError
                    });
                }
                else
                {
                    // ItemArray replaces the values of the existing row in place, so repeated
                    // calls never add a second summary row while _DttRow is set.
                    _DttRow.ItemArray = new object[]{
                        _NextLogId,
                        _dtStart,
                        _dtEnd,
                        _strMsg,
                        _strError
                    };
                }
                // The row is only committed here. Writing it to disk is left to SaveDataSetFile,
                // which serializes the whole of _LogDs.
                _DataTable.AcceptChanges();
            }
            catch (System.Exception ex)
            {
			Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText2232(), ex.Message);
            }
        }

        /// <summary>
        /// Records the current progress in the history table and then rewrites the whole log file
        /// from _LogDs. Every call that completes serializes both tables again, so the file matches
        /// the in-memory state after that call.
        /// </summary>
        private void SaveDataSetFile()
        {
            string _strComLocation = string.Empty;
            try
            {
                // The location is the current item's full URL when there is a current item.
                // Otherwise it is _strComURL when _ProgressBarArg equals the text from
                // StringTable.ReadStringAt758Len8(), and empty in all other cases.
                if (_CurrentItem != null)
                {
                    _strComLocation = _CurrentItem.GetFullUrl();
                }
                else if (_ProgressBarArg == StringTable.ReadStringAt758Len8())
                {
                    _strComLocation = _strComURL;
                }
                else
                {
                    _strComLocation = "";
                }

                // A new history row is started when there is none yet or when the location
                // differs, ignoring case, from the one recorded last; otherwise the last row is
                // updated. For locations A, A, B over three calls, the first adds a row, the
                // second overwrites it and the third adds a second row.
                if (_HLDttRow == null || string.Compare(_strComLocation, _strOldLocation, true) != 0)
                {
                    // The type is lower-cased before it is stored, so a null _strType throws here,
                    // and the catch logs it without writing the file.
                    _HLDttRow = _HistoryLogDs.Rows.Add(new object[]{
                        _strListName,
                        _strType.ToLower(),
                        _strStatus,
                        _strComLocation,
                        _strDestination,
                        _lstViewInformation,
                        _SPDownloadSizePerSec,
                        _SPWriteSpeedPerSec,
                        _SXPositiveDownload,
                         _SyncFinished,
                        _SXNegativeDownload,
                        _SXPositiveWrite,
                        _SXNegativeWrite,
                         _SPIncrementalListItems,
                        _SPFailedListItems,
                        _SXAttachPositiveDownload,
                        _SXAttachNegativeDownload,
                        _SPDeletedListItems,
                        _SXAttachPositiveWrite,
                        _SPLogPath,
                        _strDTTRandNum,
                        _strLogInfo,
                        _SPListViewItems,
                        _strFrmRandNum
                    });
                    // _strOldLocation and _strStatusInfo are set only when a row is added. Updates
                    // of the same row leave them at the values from that row's first call.
                    _strOldLocation = _strComLocation;
                    _strStatusInfo = _strStatus;
                }
                else
                {
                    // Writes the same twenty-four values, in the same order as the insert above,
                    // over the current row.
                    _HLDttRow.ItemArray = new object[]{
                        _strListName,
                        _strType.ToLower(),
                        _strStatus,
                        _strComLocation,
                        _strDestination,
                        _lstViewInformation,
                        _SPDownloadSizePerSec,
                        _SPWriteSpeedPerSec,
                        _SXPositiveDownload,
                        _SyncFinished,
                        _SXNegativeDownload,
                        _SXPositiveWrite,
                        _SXNegativeWrite,
                        _SPIncrementalListItems,
                        _SPFailedListItems,
                        _SXAttachPositiveDownload,
                        _SXAttachNegativeDownload,
                        _SPDeletedListItems,
                        _SXAttachPositiveWrite,
                        _SPLogPath,
                        _strDTTRandNum,
                        _strLogInfo,
                        _SPListViewItems,
                        _strFrmRandNum
                    };
                }
                _HistoryLogDs.AcceptChanges();
                // Committing the whole DataSet also commits any pending rows of _DataTable before
                // the file is written.
                _LogDs.AcceptChanges();

                // The file path is strExportLogPath joined directly with the name from
                // StringTable.ReadText2212().
                string strHistFilePath = strExportLogPath + StringTable.ReadText2212();

                // An existing file is opened with Truncate, so the new XML fully replaces the old
                // content; otherwise CreateNew makes the file. If the file appears between the
                // Exists check and the open, CreateNew throws and the catch logs the error. The
                // using block closes the stream even when WriteXml fails.
                using (FileStream _oFileStreamHL = new FileStream(strHistFilePath, File.Exists(strHistFilePath) == true ? FileMode.Truncate : FileMode.CreateNew, System.IO.FileAccess.Write))
                {
                    //To Save the log to the file
                    _LogDs.WriteXml(_oFileStreamHL);
                }
            }
            catch (System.Exception ex)
            {
			Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText2222(), ex.Message);
            }
        }

        /// <summary>
        /// These setters are write-only and just store their value in private fields. ItemCount is
        /// kept in _iTotalInserted.
        /// </summary>
        public string ListTitle { set { _strListTitle = value; } }
        public int ItemCount { set { _iTotalInserted = value; } }
        public string SiteUrl { set { _strSiteUrl = value; } }
        public string WebUrl { set { _strWebUrl = value; } }
        /// <summary>
        /// OutputFolder is the only one of these properties that can be read back; it exposes
        /// _SPLogPathLink.
        /// </summary>
        public string OutputFolder { get { return _SPLogPathLink; } set { _SPLogPathLink = value; } }

        /// <summary>
        /// Passes the current _strMessage to JoinPath, together with the site and web URLs joined
        /// with the texts from StringTable.ReadText2202() and ReadStringAt13914Len2(), and stores
        /// the result back in _strMessage.
        /// </summary>
        public void TrackMetadata()
        {
            _strMessage = JoinPath(_strMessage, _strSiteUrl + StringTable.ReadText2202() + _strWebUrl + StringTable.ReadStringAt13914Len2());
        }
        /// <summary>
        /// Returns the next file name. A top-level name is numbered by _iFileIndex when strParentId
        /// is null or empty; otherwise a child name is built from the parent id and _iSubFileIndex.
        /// Both counters are pre-incremented, so with _iFileIndex at 0 the first top-level call
        /// formats 1 and the next formats 2. After a top-level call resets the child count, two
        /// child calls for parent P use 1 and 2.
        /// </summary>
        private string FormatFileName(string strParentId)
        {
            if (string.IsNullOrEmpty(strParentId))
            {
                ResetCounters();
                // The reset runs before the top-level name is formatted, so every new top-level
                // file restarts child numbering and clears _strLastFileName.
                return string.Format(StringTable.ReadText2192(), ++_iFileIndex);
            }
            else
                return string.Format(StringTable.ReadText038(), strParentId, ++_iSubFileIndex);
        }
        /// <summary>
        /// Restarts child numbering and forgets the last file name. _iFileIndex is not touched.
        /// </summary>
        private void ResetCounters()
        {
            _iSubFileIndex = 0;
            _strLastFileName = string.Empty;
        }

        /// <summary>
        /// Prepares rule filtering when any of the list, folder or item rule settings has
        /// ApplyExportCondition set. It creates _dtCondition and then turns the list, folder and
        /// item rules into filter text, in that order. When no rule applies, _dtCondition and the
        /// three filter fields are left as they were.
        /// </summary>
        private void LoadRuleTables()
        {
            try
            {
                isRuleApplied = ExportSettings.ListRuleSettings.ApplyExportCondition || ExportSettings.FolderRuleSettings.ApplyExportCondition || ExportSettings.ItemRuleSettings.ApplyExportCondition;
                if (isRuleApplied)
                {
                    // _dtCondition gets twenty-two typed columns: four DateTime, one Double,
                    // twelve strings, a second Double and four more strings. No rows are added
                    // here, and a second call replaces the table with a new empty one.
                    _dtCondition = new DataTable();
                    _dtCondition.Columns.Add(new DataColumn(StringTable.β(), typeof(DateTime)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadText1592(), typeof(DateTime)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadStringAt8Len16(), typeof(DateTime)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadText1602(), typeof(DateTime)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.Ҳ(), typeof(Double)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadStringAt10534Len18(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadStringAt10014Len22(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadStringAt2764Len34(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadStringAt8458Len28(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadStringAt7816Len20(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadStringAt7354Len22(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.р(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.п(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.с(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadStringAt45206Len30(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadStringAt5048Len54(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadStringAt1272Len38(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadText1612(), typeof(Double)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadText1622(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadStringAt1210Len44(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.т(), typeof(String)));
                    _dtCondition.Columns.Add(new DataColumn(StringTable.ReadStringAt23068Len32(), typeof(String)));
                    // Each builder catches and logs its own errors, so a failure in one still lets
                    // the next ones run. This inner catch only sees errors from reading the rule
                    // lists off ExportSettings.
                    try
                    {
                        List<ExportRules> listlistRule = ExportSettings.MetadataRules;
                        BuildMetadataRuleText(listlistRule);

                        List<ExportRules> listFolderRule = ExportSettings.FolderMetadataRules;
                        BuildFolderRuleText(listFolderRule);

                        List<ExportRules> listItemRule = ExportSettings.ItemMetadataRules;
                        BuildItemRuleText(listItemRule);
                    }
                    catch (Exception ex)
                    {
					Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText2172(), ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
			// This outer catch covers building _dtCondition and reading the rule settings flags.
			Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText2182(), ex.Message);
            }
        }

        /// <summary>
        /// Turns the list rules into one filter string in _strFilter. A rule whose internal text
        /// contains the token from StringTable.ReadStringAt118Len14(), and whose display text ends
        /// in a known relative range, is rewritten with concrete dates from GetDateRange; other
        /// rules keep their text. Every rule, rewritten or not, is then appended followed by the
        /// text from StringTable.ж().
        /// </summary>
        private void BuildMetadataRuleText(List<ExportRules> exportRules)
        {
            try
            {
                StringBuilder _append = new StringBuilder();
                foreach (ExportRules _rules in exportRules)
                {
                    // Null or empty rules skip the rewrite but are still appended below, so they
                    // add just the separator.
                    if (!string.IsNullOrEmpty(_rules.InternalRule))
                    {
                        // The field name is the trimmed text between the first opening marker from
                        // StringTable.о() and the first closing marker from ReadStringAt114Len2().
                        // With the opening marker at index 4 and the closing one at 15,
                        // Substring(5, 10) takes characters 5 through 14. A closing marker before
                        // the opening one gives a negative length, which throws and ends the loop
                        // in the catch.
                        int indexOfIFirst = _rules.InternalRule.IndexOf(StringTable.о());
                        int indexOfILast = _rules.InternalRule.IndexOf(StringTable.ReadStringAt114Len2());
                        // strPrefix below is empty both when the opening marker sits at index 0
                        // and when it is missing, so Substring is never called with a length of -1
                        // there.
                        string strInternalName = _rules.InternalRule.Substring(indexOfIFirst + 1, indexOfILast - (indexOfIFirst + 1)).Trim();
                        // The text before the first marker, such as the joining word of a later rule,
                        // is kept in front of the rewritten rule.
                        string strPrefix = indexOfIFirst > 0 ? _rules.InternalRule.Substring(0, indexOfIFirst) : string.Empty;
                        // Only rules containing the token from StringTable.ReadStringAt118Len14()
                        // get a date rewrite. All others keep their internal text unchanged.
                        if (_rules.InternalRule.Contains(StringTable.ReadStringAt118Len14()))
                        {
                            // The range label is read from DisplayRule, not InternalRule. It is
                            // the text after the last opening marker, minus the final character.
                            // For a display rule of length 30 with its last opening marker at
                            // index 12, Substring(13, 16) takes characters 13 through 28 and drops
                            // the one at 29.
                            string strDateRange = _rules.DisplayRule.Substring(_rules.DisplayRule.LastIndexOf(StringTable.о()) + 1, _rules.DisplayRule.Length - 1 - (_rules.DisplayRule.LastIndexOf(StringTable.о()) + 1));
                            // The label is compared, ignoring case, with eight texts from
                            // StringTable, one for each DateRangeEnum case used below. A label
                            // that matches none of them leaves the rule as it was.
                            if (string.Equals(strDateRange, StringTable.ReadStringAt42700Len18(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.WithinThisWeek, out dtBegin, out dtEnd);
                                // Range cases write two comparisons on the same field, one against
                                // the short date of dtBegin and one against dtEnd, between the
                                // opening marker and the text from StringTable.ю().
                                // ToShortDateString uses the current culture, so the date format
                                // in the filter follows the machine's culture settings.
                                string strInternalRule = strPrefix + StringTable.о() + strInternalName + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                // The ExportRules object itself is changed in place, so any code
                                // holding the same objects later sees the rewritten text rather
                                // than the relative rule.
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt40652Len20(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.WithinThisMonth, out dtBegin, out dtEnd);
                                string strInternalRule = strPrefix + StringTable.о() + strInternalName + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt40184Len18(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.WithinLastWeek, out dtBegin, out dtEnd);
                                string strInternalRule = strPrefix + StringTable.о() + strInternalName + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt39854Len20(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.WithinLastMonth, out dtBegin, out dtEnd);
                                string strInternalRule = strPrefix + StringTable.о() + strInternalName + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt39416Len10(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.ChangedOnToday, out dtBegin, out dtEnd);
                                // The single-day cases write one comparison against the short date
                                // of dtEnd only. dtBegin from GetDateRange is not used here.
                                string strInternalRule = strPrefix + StringTable.о() + strInternalName + StringTable.ReadText2152() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt38738Len18(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.ChangedOnYesterday, out dtBegin, out dtEnd);
                                string strInternalRule = strPrefix + StringTable.о() + strInternalName + StringTable.ReadText2152() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt38254Len22(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.LastOneWeek, out dtBegin, out dtEnd);
                                // LastOneWeek and LastTwoWeek use the same two-comparison form as
                                // the within-week and within-month cases.
                                string strInternalRule = strPrefix + StringTable.о() + strInternalName + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt29776Len24(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.LastTwoWeek, out dtBegin, out dtEnd);
                                string strInternalRule = strPrefix + StringTable.о() + strInternalName + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                        }
                    }
                    // Each rule is appended with the separator from StringTable.ж(). Trim later
                    // removes only leading and trailing whitespace.
                    _append.Append(_rules.InternalRule + StringTable.ж());
                    // _strFilter is reassigned after every rule, so it holds the text of all rules
                    // appended so far. With an empty rule list the loop never runs, and _strFilter
                    // keeps its earlier value.
                    _strFilter = _append.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
			// An exception stops the loop, and _strFilter keeps the text of the rules appended
			// before the failing one.
			Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText2162(), ex.Message);
            }
        }

        /// <summary>
        /// This follows the same conversion as the list rules and keeps the text before the first
        /// marker, so the folder prefix survives the rewrite.
        /// </summary>
        private void BuildFolderRuleText(List<ExportRules> exportRules)
        {
            // Here the prefix comes from Substring(0, indexOfIFirst), which throws when the
            // opening marker is absent. The catch then logs the error, and _strFolderFilter keeps
            // its earlier value, since it is assigned only after the loop.
            try
            {
                StringBuilder _append = new StringBuilder();
                foreach (ExportRules _rules in exportRules)
                {
                    if (!string.IsNullOrEmpty(_rules.InternalRule))
                    {
                        int indexOfIFirst = _rules.InternalRule.IndexOf(StringTable.о());
                        int indexOfILast = _rules.InternalRule.IndexOf(StringTable.ReadStringAt114Len2());
                        string strInternalName1 = _rules.InternalRule.Substring(0, indexOfIFirst);
                        string strInternalName2 = _rules.InternalRule.Substring(indexOfIFirst + 1, indexOfILast - (indexOfIFirst + 1)).Trim();
                        if (_rules.InternalRule.Contains(StringTable.ReadStringAt118Len14()))
                        {
                            string strDateRange = _rules.DisplayRule.Substring(_rules.DisplayRule.LastIndexOf(StringTable.о()) + 1, _rules.DisplayRule.Length - 1 - (_rules.DisplayRule.LastIndexOf(StringTable.о()) + 1));
                            if (string.Equals(strDateRange, StringTable.ReadStringAt42700Len18(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.WithinThisWeek, out dtBegin, out dtEnd);
                                // The prefix and field name are called strInternalName1 and
                                // strInternalName2 here. The rewritten text has the same shape as
                                // in the list rule builder.
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName2 + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt40652Len20(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.WithinThisMonth, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName2 + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt40184Len18(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.WithinLastWeek, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName2 + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt39854Len20(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.WithinLastMonth, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName2 + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt39416Len10(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.ChangedOnToday, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2152() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt38738Len18(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.ChangedOnYesterday, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2152() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt38254Len22(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.LastOneWeek, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName2 + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt29776Len24(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.LastTwoWeek, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName2 + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                        }
                    }
                    _append.Append(_rules.InternalRule + StringTable.ж());
                }
                // The folder filter is set once, after all rules, so it holds either the whole
                // joined list or, after a failure, nothing new at all.
                _strFolderFilter = _append.ToString().Trim();
            }
            catch (Exception ex)
            {
			Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText2162(), ex.Message);
            }
        }

        /// <summary>
        /// Builds _strItemFilter from the item rules the same way the folder builder does. This
        /// includes taking the text before the first opening marker as a prefix, which throws when
        /// that marker is missing.
        /// </summary>
        private void BuildItemRuleText(List<ExportRules> exportRules)
        {
            try
            {
                StringBuilder _append = new StringBuilder();
                foreach (ExportRules _rules in exportRules)
                {
                    if (!string.IsNullOrEmpty(_rules.InternalRule))
                    {
                        int indexOfIFirst = _rules.InternalRule.IndexOf(StringTable.о());
                        int indexOfILast = _rules.InternalRule.IndexOf(StringTable.ReadStringAt114Len2());
                        string strInternalName1 = _rules.InternalRule.Substring(0, indexOfIFirst);
                        string strInternalName2 = _rules.InternalRule.Substring(indexOfIFirst + 1, indexOfILast - (indexOfIFirst + 1)).Trim();
                        if (_rules.InternalRule.Contains(StringTable.ReadStringAt118Len14()))
                        {
                            string strDateRange = _rules.DisplayRule.Substring(_rules.DisplayRule.LastIndexOf(StringTable.о()) + 1, _rules.DisplayRule.Length - 1 - (_rules.DisplayRule.LastIndexOf(StringTable.о()) + 1));
                            if (string.Equals(strDateRange, StringTable.ReadStringAt42700Len18(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.WithinThisWeek, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName2 + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt40652Len20(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.WithinThisMonth, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName2 + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt40184Len18(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.WithinLastWeek, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName2 + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt39854Len20(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.WithinLastMonth, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName2 + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt39416Len10(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.ChangedOnToday, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2152() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt38738Len18(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.ChangedOnYesterday, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2152() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt38254Len22(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.LastOneWeek, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName2 + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                            else if (string.Equals(strDateRange, StringTable.ReadStringAt29776Len24(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtBegin, dtEnd;
                                // To Get DateRange
                                GetDateRange(DateRangeEnum.LastTwoWeek, out dtBegin, out dtEnd);
                                string strInternalRule = strInternalName1 + StringTable.о() + strInternalName2 + StringTable.ReadText2122() + dtBegin.ToShortDateString() + StringTable.ReadText2132() + strInternalName2 + StringTable.ReadText2142() + dtEnd.ToShortDateString() + StringTable.ю();
                                _rules.InternalRule = strInternalRule;
                            }
                        }
                    }
                    _append.Append(_rules.InternalRule + StringTable.ж());
                }
                // With an empty item rule list this stores an empty string, whereas the list
                // builder leaves its filter unchanged in that case.
                _strItemFilter = _append.ToString().Trim();
            }
            catch (Exception ex)
            {
			// The item builder logs with the same two StringTable texts as the list and folder
			// builders.
			Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText2162(), ex.Message);
            }
        }
	}
}
