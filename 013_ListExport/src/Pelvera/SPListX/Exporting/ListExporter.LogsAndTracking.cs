/*
 * Records the progress and outcome of a list export in several forms: formatted text lines written
 * to jy, jz, ka and YPqf0Z, an XML log built in logDataSet, and an XML track file built in ke. The
 * text loggers share the value from exportClient.GetListDelimiter, with bg.Τ() used when it is
 * empty, and pass each value through TextUtilities.FilterQuoter.sfiqp. AddListColumnInformation
 * and WriteLogFile depend on the tables created by CreateLogDataSet, and TrackExportOptions and
 * SaveTrackFile depend on those from CreateTrackDataSet. LogListExportEvent ties the parts
 * together: for a failed list it updates counters, the web-request line and the options row, then
 * saves the track file. The logging, tracking and saving methods catch their own exceptions and
 * write them to the error log instead of rethrowing.
 */
using System;
using System.Data;
using System.Xml;
using System.IO;
using System.Text;

using System.Linq;

using System.Collections.Generic;
using Microsoft.SharePoint.Client;
using Pelvera.SPListX.Exporting.Model;
using __na963f81adc3205f5338c655e;
using Pelvera.SPListX.Exporting.Model.MetadataOptions;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter : u, C0mct, IMetadataTracker
    {
        #region Model Events

        /// <summary>
        /// Event that needs to be logged while list export
        /// </summary>
        private void LogListExportEvent()
        {
            // Everything, including the failure bookkeeping below, sits in one try, so an
            // exception stops the remaining steps and is only written to the error log.
            try
            {
                // The value returned by exportClient.GetListDelimiter, or bg.Τ() when that value
                // is empty, goes into IpAddress and becomes the first argument after the format
                // string; LogWebRequest, LogExportedRow and LogSummaryEntry repeat the same
                // lookup.
                string IpAddress = exportClient.GetListDelimiter();
                if (IpAddress == string.Empty)
                    IpAddress = bg.Τ();

                // ld is normalized here: occurrences of bg.aki() are removed and a null value
                // becomes empty, so ld is non-null when LogWebRequest, reached below, calls
                // ld.Replace on it.
                if (!string.IsNullOrEmpty(ld))
                {
                    ld = ld.Replace(bg.aki(), "");
                }
                else
                {
                    ld = string.Empty;
                }

                // When jy is null nothing is written, and the failure counters and track-file save
                // below are skipped too, because they sit inside this check.
                if (jy != null)
                {
                    // The format string bg.akk() receives fourteen arguments in a fixed order;
                    // LogWebRequest writes the same sequence without OOkLy using bg.akh().
                    jy.WriteLine(
                        bg.akk(), IpAddress,
                        TextUtilities.FilterQuoter.sfiqp(la), TextUtilities.FilterQuoter.sfiqp(kq), TextUtilities.FilterQuoter.sfiqp(LoggedObjectPath), TextUtilities.FilterQuoter.sfiqp(kt), TextUtilities.FilterQuoter.sfiqp(lf), TextUtilities.FilterQuoter.sfiqp(ku), TextUtilities.FilterQuoter.sfiqp(ld),
                        TextUtilities.FilterQuoter.sfiqp(lc), TextUtilities.FilterQuoter.sfiqp(ResultNumber), TextUtilities.FilterQuoter.sfiqp(ResultRemarks), TextUtilities.FilterQuoter.sfiqp(lj), TextUtilities.FilterQuoter.sfiqp(kx), TextUtilities.FilterQuoter.sfiqp(OOkLy));

                    // Flushing after each line pushes it to the underlying stream before the
                    // failure handling and track save run.
                    jy.Flush();
                    // A negative ResultNumber or a non-empty ResultRemarks marks the list as failed. That bumps
                    // both counters, records the web request, refreshes the options row and calls
                    // IncrementErrorCount before the track row is saved.
                    if (ResultNumber < 0 || ResultRemarks != string.Empty)
                    {
                        // A null ResultRemarks also passes the != string.Empty test and counts as
                        // a failure. failedCount goes into the track row and taskErrorCount into
                        // the options row, so both increments must come before those calls.
                        failedCount++;
                        taskErrorCount++;
                        // LogWebRequest runs here, before ResultRemarks is overwritten below, so
                        // the web-request line carries the real remarks.
                        LogWebRequest();
                        TrackExportOptions();
                        IncrementErrorCount();
                    }
                    // The track row is saved with an Incomplete result and a temporary ResultRemarks
                    // value. ResultRemarks is then cleared and errorNotes replaced, so the next list starts
                    // with an empty error and buffer.
                    mh = ExportResult.Incomplete;
                    ResultRemarks = bg.akc();
                    SaveTrackFile();
                    ResultRemarks = string.Empty;
                    errorNotes = new StringBuilder();
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged, and counters already incremented before
                // the failure are not rolled back.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aiu(), bg.akl(), ex.Message);
            }
        }

        /// <summary>
        /// Method to track the web request executed.
        /// </summary>
        private void LogWebRequest()
        {
            try
            {

                string IpAddress = exportClient.GetListDelimiter();
                if (IpAddress == string.Empty)
                    IpAddress = bg.Τ();

                // Nothing is written when jz is null, and unlike LogListExportEvent this method
                // changes no counters or shared fields.
                if (jz != null)
                {
                    // Thirteen values follow the format string; ld is stripped of bg.aki() here as
                    // well, so this line does not rely on the normalization done in
                    // LogListExportEvent.
                    jz.WriteLine(bg.akh(),
                    IpAddress, TextUtilities.FilterQuoter.sfiqp(la), TextUtilities.FilterQuoter.sfiqp(kq),
                    TextUtilities.FilterQuoter.sfiqp(LoggedObjectPath), TextUtilities.FilterQuoter.sfiqp(kt), TextUtilities.FilterQuoter.sfiqp(lf),
                    TextUtilities.FilterQuoter.sfiqp(ku), TextUtilities.FilterQuoter.sfiqp(ld.Replace(bg.aki(), "")),
                    TextUtilities.FilterQuoter.sfiqp(lc), TextUtilities.FilterQuoter.sfiqp(ResultNumber), TextUtilities.FilterQuoter.sfiqp(ResultRemarks),
                    TextUtilities.FilterQuoter.sfiqp(lj), TextUtilities.FilterQuoter.sfiqp(kx));
                    jz.Flush();
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aiu(), bg.akj(), ex.Message);
            }
        }

        /// <summary>
        /// Writes the exported row and its file to the log
        /// </summary>
        private void LogExportedRow(DataRow row, string file)
        {
            try
            {

                string IpAddress = exportClient.GetListDelimiter(); ;
                if (IpAddress == string.Empty)
                    IpAddress = bg.Τ();

                // Both ka and row must be non-null; a null row writes nothing and leaves kd
                // unchanged.
                if (ka != null && row != null)
                {
                    // While kd is true a header line is written from the column names of
                    // row.Table, and kd is cleared after it, so the header appears once until kd
                    // is set true again.
                    if (kd)
                    {
                        foreach (DataColumn col in row.Table.Columns)
                        {
                            // Each name, like each value below, is followed by the IpAddress
                            // value, so a header for columns Title and Size reads Title,
                            // separator, Size, separator, then bg.aip() in the slot that data
                            // lines use for the file name.
                            ka.Write(TextUtilities.FilterQuoter.sfiqp(col.ColumnName) + IpAddress);
                        }
                        ka.WriteLine(TextUtilities.FilterQuoter.sfiqp(bg.aip()));
                        kd = false;
                    }

                    // Data lines keep the same column order as the header because both loops walk
                    // row.Table.Columns.
                    foreach (DataColumn col in row.Table.Columns)
                    {
                        ka.Write(TextUtilities.FilterQuoter.sfiqp(row[col]) + IpAddress);
                    }
                    // The file argument ends the line, under the bg.aip() label of the header.
                    ka.WriteLine(TextUtilities.FilterQuoter.sfiqp(file));
                    ka.Flush();
                }
            }
            catch (Exception exx)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aiu(), bg.akg(), exx.Message);
            }
        }

        /// <summary>
        /// Writes an entry to the summary log.
        /// </summary>
        private void LogSummaryEntry()
        {
            try
            {
                string IpAddress = exportClient.GetListDelimiter(); ;
                if (IpAddress == string.Empty)
                    IpAddress = bg.Τ();

                // The summary line carries its own set of seven values, including QHQfc and lk,
                // which the other log lines do not use.
                if (YPqf0Z != null)
                {
                    YPqf0Z.WriteLine(bg.ake(),
                        IpAddress, TextUtilities.FilterQuoter.sfiqp(la), TextUtilities.FilterQuoter.sfiqp(QHQfc),
                        TextUtilities.FilterQuoter.sfiqp(LoggedObjectPath), TextUtilities.FilterQuoter.sfiqp(kt),
                        TextUtilities.FilterQuoter.sfiqp(ku), TextUtilities.FilterQuoter.sfiqp(lk));
                    YPqf0Z.Flush();
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aiu(), bg.akf(), ex.Message);
            }
        }

        #endregion

        #region Track Web Requests

        /// <summary>
        /// This routine initiates the web request tracking records
        /// </summary>
        private void InitializeWebRequestTracking()
        {
            // ir starts as the process account's domain and user name joined by bg.acq(); if the
            // branch below throws before assigning, this is the value passed on in finally.
            ir = Environment.UserDomainName + bg.acq() + Environment.UserName;
            try
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ajx(), bg.ajy(), ir);

                // For MicrosoftOnlineProvider sites ir is replaced by the fixed value bg.ajz();
                // for any other provider it comes from om(gg).
                if (hw.SourceSite.Provider == StsProvider.MicrosoftOnlineProvider)
                    ir = bg.ajz();
                else
                    ir = om(gg);

                // The starting value and the resolved value are both written to the error log
                // under the same bg.ajx() tag, before and after the change.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ajx(), bg.aka(), ir);
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.akb(), ex.Message);
            }
            finally
            {
                // This runs whether or not the lookup succeeded, so _eventSource always receives some
                // value of ir.
                try
                {
                    // A failure of this call is caught separately and logged with bg.akd(), so
                    // neither step can throw out of InitializeWebRequestTracking.
                    _eventSource.__n2cdc942ab7dead876c714357(ir, bg.akc());
                }
                catch (Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.akb(), bg.akd(), ex.Message);
                }
            }
        }

        #endregion Track Web Requests
        /// <summary>
        /// Initialize the member variables
        /// </summary>
        private void InitializeMembers()
        {
            // Every counter that SaveTrackFile writes to a track row is set back to zero here, and
            // la is stamped with the current local time, so each run starts from zero counts and
            // its own start time.
            totalSize = 0;
            lp = 0;
            lw = 0;
            handledItemCount = 0;
            lu = 0;
            lv = 0;
            lx = 0;
            ly = 0;
            NNjy9 = 0;
            lz = 0;
            ma = 0;
            mc = 0;
            overwrittenCount = 0;
            failedCount = 0;
            lf = "";
            // OOkLy starts at 1 rather than 0; it is the last argument of the list-event line.
            OOkLy = 1;
            mh = ExportResult.Incomplete;
            ResultRemarks = "";
            lj = "";
            kw = "";
            kx = "";
            lf = "";
            OOkLy = 1;
            writtenFileName = "";
            // li and metadataFileNames get new list instances rather than being cleared.
            li = new List<ListViewInformation>();
            metadataFileNames = new List<string>();
            la = DateTime.Now;
            lc = "";
            ld = "";
            kz = string.Empty;
        }
        private void UpdateProgress()
        {
            // path starts empty and is chosen below; if an exception occurs, no status update is
            // sent for this call.
            string path = "";

            try
            {
                // The percentage is recomputed only while mk is set; otherwise the last value of
                // progressPercentage is reused.
                if (mk == true)
                {
                    // percentPerStep * mi gives the completed-block base and currentStepPercent / mj adds the current
                    // fraction. For example, 2 * 50 + 10 / 40 = 100.25, and the cast below
                    // truncates it to 100.
                    progressPercentage = percentPerStep * mi + (double)currentStepPercent / (double)mj;
                }

                // The reported path uses the first case that applies: ku when physical files are
                // exported, otherwise the metadata writer's current file name, otherwise the
                // configured metadata export path.
                if (hw.FileOptions.ExportPhysicalFile)
                    path = ku;
                else if (MetadataFileWriter != null && MetadataFileWriter.FileName != null)
                    path = MetadataFileWriter.FileName;
                else
                    path = hw.Metadata.MetadataFileExportPath;

                // When taskMode matches bg.aex(), the overload that also takes the totals mj and mi
                // is used.
                if (taskMode == bg.aex())
                    _eventSource.OnTaskRunnerStatusUpdate(ks, LoggedObjectPath, path, currentStepPercent, (int)progressPercentage, h8Yv8, jb, (ulong)mj, (ulong)mi, XTG6kZ, GfrrfZ, E0Sjd);
                else
                    _eventSource.OnTaskRunnerStatusUpdate(ks, LoggedObjectPath, path, currentStepPercent, (int)progressPercentage, h8Yv8, jb, XTG6kZ, GfrrfZ, E0Sjd);
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ajw(), ex.Message);
            }
        }
        #region Model Properties
        /// <summary>
        /// Returns the DataSet object held in logDataSet, so a caller sees rows added later by
        /// AddListColumnInformation.
        /// </summary>
        public DataSet bqq
        {
            get { return logDataSet; }
        }

        #endregion Model Properties

        #region Logfile Methods

        /// <summary>
        /// This method creates the dataset that stores the xml value
        /// </summary>
        private void CreateLogDataSet()
        {
            // This builds one parent table, libraryTable, keyed by the list identifier, with four child
            // tables linked to it through nested relations.
            logDataSet = new DataSet(bg.ajb());
            // libraryTable has nine columns: a string key, four booleans, two strings, an int and
            // a boolean, matching the nine values AddListColumnInformation adds by position.
            libraryTable = new DataTable(bg.ψ());
            libraryTable.Columns.Add(new DataColumn(bg.aan(), typeof(string), "", MappingType.Attribute));
            libraryTable.Columns.Add(new DataColumn(bg.ajc(), typeof(bool), "", MappingType.Attribute));
            libraryTable.Columns.Add(new DataColumn(bg.ajd(), typeof(bool), "", MappingType.Attribute));
            libraryTable.Columns.Add(new DataColumn(bg.aje(), typeof(bool), "", MappingType.Attribute));
            libraryTable.Columns.Add(new DataColumn(bg.ajf(), typeof(bool), "", MappingType.Attribute));
            libraryTable.Columns.Add(new DataColumn(bg.ajg(), typeof(string), "", MappingType.Attribute));
            libraryTable.Columns.Add(new DataColumn(bg.ajh(), typeof(string), "", MappingType.Attribute));
            libraryTable.Columns.Add(new DataColumn(bg.aji(), typeof(int), "", MappingType.Attribute));
            libraryTable.Columns.Add(new DataColumn(bg.ajj(), typeof(bool), "", MappingType.Attribute));
            // Each child table has the bg.ajl() link column first, holding the parent's key; in
            // kj, logColumnTable and lOsF0Z it is Hidden and is left out of the XML, where nesting
            // already shows the parent, while kk maps it as an attribute.
            kj = new DataTable(bg.ajk());
            kj.Columns.Add(new DataColumn(bg.ajl(), typeof(string), "", MappingType.Hidden));
            kj.Columns.Add(new DataColumn(bg.aan(), typeof(string), "", MappingType.Attribute));
            kj.Columns.Add(new DataColumn(bg.ajm(), typeof(string), "", MappingType.Attribute));

            logColumnTable = new DataTable(bg.ajn());
            logColumnTable.Columns.Add(new DataColumn(bg.ajl(), typeof(string), "", MappingType.Hidden));
            logColumnTable.Columns.Add(new DataColumn(bg.aan(), typeof(string), "", MappingType.Attribute));
            logColumnTable.Columns.Add(new DataColumn(bg.ajm(), typeof(string), "", MappingType.Attribute));
            logColumnTable.Columns.Add(new DataColumn(bg.ajo(), typeof(bool), "", MappingType.Attribute));
            logColumnTable.Columns.Add(new DataColumn(bg.ajp(), typeof(bool), "", MappingType.Attribute));

            lOsF0Z = new DataTable(bg.г());
            lOsF0Z.Columns.Add(new DataColumn(bg.ajl(), typeof(string), "", MappingType.Hidden));
            lOsF0Z.Columns.Add(new DataColumn(bg.aan(), typeof(string), "", MappingType.Attribute));
            lOsF0Z.Columns.Add(new DataColumn(bg.ajq(), typeof(bool), "", MappingType.Attribute));

            kk = new DataTable(bg.ajr());
            kk.Columns.Add(new DataColumn(bg.ajl(), typeof(string), "", MappingType.Attribute));
            kk.Columns.Add(new DataColumn(bg.aan(), typeof(string), "", MappingType.Attribute));
            kk.Columns.Add(new DataColumn(bg.ajm(), typeof(string), "", MappingType.Attribute));
            kk.Columns.Add(new DataColumn(bg.aip(), typeof(string), "", MappingType.Attribute));
            // Tables are added to logDataSet before the relations, because a DataRelation can only
            // be added when both of its tables belong to the same DataSet.
            logDataSet.Tables.Add(libraryTable);
            logDataSet.Tables.Add(logColumnTable);
            logDataSet.Tables.Add(lOsF0Z);
            logDataSet.Tables.Add(kj);
            logDataSet.Tables.Add(kk);
            // The key lets AddListColumnInformation call Rows.Find with a list's full URL, and
            // makes adding a second row with the same value throw a ConstraintException.
            libraryTable.PrimaryKey = new DataColumn[] { libraryTable.Columns[bg.aan()] };
            // Passing true creates a foreign-key constraint, so a child row whose link value has
            // no parent row in libraryTable is rejected. Nested makes the child rows appear inside their
            // parent element in the XML.
            DataRelation relation = new DataRelation(bg.ajs(), libraryTable.Columns[bg.aan()], logColumnTable.Columns[bg.ajl()], true);
            relation.Nested = true;

            DataRelation relation1 = new DataRelation(bg.ajt(), libraryTable.Columns[bg.aan()], lOsF0Z.Columns[bg.ajl()], true);
            relation1.Nested = true;

            DataRelation relation2 = new DataRelation(bg.aju(), libraryTable.Columns[bg.aan()], kj.Columns[bg.ajl()], true);
            relation2.Nested = true;

            DataRelation relation3 = new DataRelation(bg.ajv(), libraryTable.Columns[bg.aan()], kk.Columns[bg.ajl()], true);
            relation3.Nested = true;

            logDataSet.Relations.Add(relation);
            logDataSet.Relations.Add(relation1);
            logDataSet.Relations.Add(relation2);
            logDataSet.Relations.Add(relation3);
        }

        /// <summary>
        /// Adds the column information to the dataset
        /// </summary>
        /// <param name="listViewFormatted">The list view formatted.</param>
        private void AddListColumnInformation(RemoteSiteModel.SiteList listViewFormatted)
        {
            try
            {
                // Rows.Find looks the list up by its full URL; only a list not yet in libraryTable
                // gets column, field and condition rows, so repeated calls for the same list add
                // no duplicate child rows.
                DataRow listRow = libraryTable.Rows.Find(listViewFormatted.GetFullUrl());
                if (listRow == null)
                {

                    // The values are positional and must match the column order of libraryTable defined
                    // in CreateLogDataSet.
                    libraryTable.Rows.Add(listViewFormatted.GetFullUrl(), listViewFormatted.__n9adad7cd7c18e76640cc5020(), listViewFormatted.__ne8c9393ff2519c6b3e0ef511(), listViewFormatted.rlHaW(), listViewFormatted.__n1c5b1d8e326d96069b1abf1a(), true, iq, listViewFormatted.__n44743630dc4ac83e8f128480(), listViewFormatted.gZyGOZ());
                    // logColumnTable gets no rows when ExportMetadataColumns is DontExport;
                    // ExportSelected reads the named entries of ColumnSet.bqz, and any other
                    // option takes every field in ColumnSet.bqy.
                    if (!hw.Metadata.ExportMetadataColumns.Equals(ExportMetadataColumnsOptions.DontExport))
                    {
                        RemoteSiteModel.RemoteListField format = null;
                        if (hw.Metadata.ExportMetadataColumns == ExportMetadataColumnsOptions.ExportSelected)
                        {
                            foreach (string columnName in ColumnSet.bqz.Keys)
                            {
                                format = ColumnSet.bqz[columnName];
                                // A name mapped to null still gets a row, with bg.aiw() as its
                                // type and false as the fourth value, while a resolved field gets
                                // its own name, type name and true. The fifth column of
                                // logColumnTable is not supplied and keeps its default.
                                if (format == null)
                                    logColumnTable.Rows.Add(listViewFormatted.GetFullUrl(), columnName, bg.aiw(), false);
                                else
                                    logColumnTable.Rows.Add(listViewFormatted.GetFullUrl(), format.BYp5WZ(), format.GetFieldTypeName(), true);
                            }

                        }
                        else
                        {
                            foreach (RemoteSiteModel.RemoteListField metadataFormat in ColumnSet.bqy)
                            {
                                logColumnTable.Rows.Add(listViewFormatted.GetFullUrl(), metadataFormat.BYp5WZ(), metadataFormat.GetFieldTypeName(), true);
                            }
                        }

                    }

                    // The bg.aiy() and bg.aiz() entries surround the loop that copies each field's
                    // display name and type name into kj.
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.aix(), bg.aiy());
                    foreach (RemoteSiteModel.RemoteListField documentLibraryColumnInformation in listViewFormatted.GetListFields())
                    {
                        kj.Rows.Add(listViewFormatted.GetFullUrl(), documentLibraryColumnInformation.GetDisplayName(), documentLibraryColumnInformation.GetFieldTypeName());
                    }
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.aix(), bg.aiz());

                    // Condition fields are checked only when ApplyExportCondition is set; the name
                    // match ignores case, and the lookup walks currentList rather than
                    // listViewFormatted.
                    if (hw.ListRuleSettings.ApplyExportCondition)
                    {
                        foreach (FieldNameCollection collection in hw.FieldNameCollection)
                        {
                            bool found = false;
                            // The scan continues after a match, and found stays true once set.
                            // Only condition fields with no matching column in currentList go to kk.
                            foreach (RemoteSiteModel.RemoteListField data in currentList.GetListFields())
                            {
                                if (string.Equals(data.GetDisplayName(), collection.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    found = true;
                                }
                            }
                            if (found == false)
                            {
                                // The fourth value, bg.aja(), fills the bg.aip() column of kk.
                                kk.Rows.Add(listViewFormatted.GetFullUrl(), collection.DisplayName, collection.FieldType, bg.aja());
                            }
                        }

                    }
                    // AcceptChanges commits the added rows, so each table reports no pending
                    // changes.
                    libraryTable.AcceptChanges();
                    logColumnTable.AcceptChanges();
                    lOsF0Z.AcceptChanges();
                    kj.AcceptChanges();
                    kk.AcceptChanges();
                    listRow = null;
                }
                else
                {
                    // An existing row is overwritten with seven values and the child tables are
                    // left alone. If an exception stops the first branch after
                    // libraryTable.Rows.Add, the parent row remains, so later calls for that list
                    // take this branch and its child rows are never added.
                    listRow.ItemArray = new object[] { listViewFormatted.GetFullUrl(), listViewFormatted.__n9adad7cd7c18e76640cc5020(), listViewFormatted.__ne8c9393ff2519c6b3e0ef511(), listViewFormatted.rlHaW(), listViewFormatted.__n1c5b1d8e326d96069b1abf1a(), true, iq };
                    libraryTable.AcceptChanges();
                    listRow = null;
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.aix(), ex.Message);
            }
        }

        /// <summary>
        /// Method to write the value of xml file
        /// </summary>
        private void WriteLogFile()
        {
            XmlTextWriter writer = null;
            try
            {
                // The file name is gd followed by bg.ait(); XmlTextWriter with Encoding.Unicode
                // writes UTF-16 and replaces any existing file with that name.
                writer = new XmlTextWriter(gd + bg.ait(), Encoding.Unicode);
                // The nested relations put child rows inside each list element, and the whole
                // DataSet is rewritten on every call.
                logDataSet.WriteXml(writer);
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aiu(), bg.aiv(), ex.Message);
            }
            finally
            {
                // The writer is flushed and closed even when WriteXml fails, so a partly written
                // file is not left open.
                if ((writer != null))
                {
                    writer.Flush();
                    writer.Close();
                    writer = null;
                }
            }
        }
        #endregion Logfile Methods

        #region Track Methods
        /// <summary>
        /// Initialize the dataset necessary to create a track file 
        /// </summary>
        private void CreateTrackDataSet()
        {
            // The track dataset holds two tables: kf for the export options and trackTable for one row
            // per tracked list.
            ke = new DataSet(bg.ahn());
            // kf has five columns, an int followed by four strings, filled by position in
            // TrackExportOptions.
            kf = new DataTable(bg.aho());
            kf.Columns.Add(new DataColumn(bg.ahp(), typeof(int), "", MappingType.Attribute));
            kf.Columns.Add(new DataColumn(bg.ahq(), typeof(string), "", MappingType.Attribute));
            kf.Columns.Add(new DataColumn(bg.ahr(), typeof(string), "", MappingType.Attribute));
            kf.Columns.Add(new DataColumn(bg.ahs(), typeof(string), "", MappingType.Attribute));
            kf.Columns.Add(new DataColumn(bg.aht(), typeof(string), "", MappingType.Attribute));
            // trackTable has twenty-four columns, and SaveTrackFile supplies exactly twenty-four
            // values in this order, so adding, removing or moving a column here means editing both
            // value lists there.
            trackTable = new DataTable(bg.ahu());
            trackTable.Columns.Add(new DataColumn(bg.ahv(), typeof(string), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.ahw(), typeof(string), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.ahx(), typeof(string), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.ahy(), typeof(string), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.ahz(), typeof(string), "", MappingType.Attribute));
            // The bg.aia() column holds a List<ListViewInformation> and is mapped as an element,
            // the only column in either track table not mapped as an attribute.
            trackTable.Columns.Add(new DataColumn(bg.aia(), typeof(List<ListViewInformation>), "", MappingType.Element));
            trackTable.Columns.Add(new DataColumn(bg.aib(), typeof(double), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aic(), typeof(double), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aid(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aie(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aif(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aig(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aih(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aii(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aij(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aik(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.ail(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aim(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.ain(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aio(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aip(), typeof(string), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.aiq(), typeof(string), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.air(), typeof(int), "", MappingType.Attribute));
            trackTable.Columns.Add(new DataColumn(bg.ais(), typeof(string), "", MappingType.Attribute));

            ke.Tables.Add(kf);
            ke.Tables.Add(trackTable);
        }

        /// <summary>
        /// This routine adds or updates the row that tracks the export options
        /// </summary>
        private void TrackExportOptions()
        {
            try
            {

                // kg caches the options row: the first call adds it and later calls overwrite its
                // five values, so when taskErrorCount goes from 1 to 2 the same row changes from 1
                // to 2 and no second row appears.
                if (kg == null)
                {
                    kg = kf.Rows.Add(taskErrorCount, ip, ir, ll, mg);
                }
                else
                {
                    kg.ItemArray = new object[] { taskErrorCount, ip, ir, ll, mg };
                }
                kf.AcceptChanges();

            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ahm(), ex.Message);
            }
        }

        /// <summary>
        /// This routine adds or updates the track row of the current list and saves the track file
        /// </summary>
        private void SaveTrackFile()
        {
            string tempSite = string.Empty;
            try
            {
                // The site key comes from currentList when it exists, otherwise from ObjectUrl when taskMode
                // matches bg.aex(), otherwise empty.
                if (currentList != null)
                    tempSite = currentList.GetFullUrl();
                else if (taskMode == bg.aex())
                    tempSite = ObjectUrl;
                else
                    tempSite = "";
                // A new row is added when no row is cached in ZKG82Z or the site key differs from
                // TBRI1Z; the comparison ignores case, so Lists/Tasks and lists/tasks update the
                // same row.
                if (ZKG82Z == null || string.Compare(tempSite, TBRI1Z, true) != 0)
                {
                    // The values are positional against the trackTable columns, so their order must
                    // follow CreateTrackDataSet.
                    ZKG82Z = trackTable.Rows.Add(kq, LoggedObjectPath.ToLower(), ku, tempSite, writtenFileName, li, totalSize,
                        lp, handledItemCount, lu, lv, lw, lx, ly, NNjy9, lz, ma, overwrittenCount, mc, failedCount, kx, ResultRemarks, mh, ky);
                    // TBRI1Z and kl change only when a new row is started, recording its site key
                    // and the value of ku at that point.
                    TBRI1Z = tempSite;
                    kl = ku;
                }
                else
                {
                    ZKG82Z.ItemArray = new object[] { kq, LoggedObjectPath.ToLower(), ku, tempSite, writtenFileName, li, totalSize,
                        lp, handledItemCount, lu, lv, lw, lx, ly, NNjy9, lz, ma, overwrittenCount, mc, failedCount, kx, ResultRemarks, mh, ky};
                }
                trackTable.AcceptChanges();
                ke.AcceptChanges();
                // The whole track DataSet is written to gd plus bg.ahk() on every save, so the
                // file holds the latest state of all rows, not an appended history.
                string trackFile = gd + bg.ahk();
                // An existing file is opened with Truncate and a missing one with CreateNew, so
                // earlier content is removed before the new XML is written.
                using (FileStream stream = new FileStream(trackFile, System.IO.File.Exists(trackFile) ? FileMode.Truncate : FileMode.CreateNew, FileAccess.Write))
                    ke.WriteXml(stream);

            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ahl(), ex.Message);
            }
        }

        #endregion Track Methods


        #region Save Methods

        public string bqr
        {
            set { kr = value; }
        }

        /// <summary>
        /// UzRRZ sets ResultNumber, which LogListExportEvent treats as a failure when it is
        /// negative.
        /// </summary>
        public int UzRRZ
        {
            set { ResultNumber = value; }
        }

        /// <summary>
        /// bqs and bqt set km and kn, the two parts TrackMetadata combines, which it reads at the
        /// moment it is called.
        /// </summary>
        public string bqs
        {
            set { km = value; }
        }

        public string bqt
        {
            set { kn = value; }
        }

        /// <summary>
        /// bqu reads and writes listsettingspagelink_pp directly, with no checks.
        /// </summary>
        public string bqu
        {
            get { return listsettingspagelink_pp; }
            set { listsettingspagelink_pp = value; }
        }
        #endregion


        /// <summary>
        /// Track Metadata Information
        /// </summary>
        public void TrackMetadata()
        {
            // The metadata text is built from km and kn and passed to JoinPath together with the current
            // kw.
            kw = JoinPath(kw, km + bg.ahj() + kn + bg.ү());
        }

        /// <summary>
        /// Builds a unique name for the exported file
        /// </summary>
        /// <param name="exportType">Export File Type</param>
        private string GetExportFileName(string exportType)
        {
            // A null or empty exportType resets kp through ResetFileCount and formats bg.brd()
            // with the next ko; otherwise bg.Ҹ() gets exportType and the next kp. The assignment
            // inside the call passes the incremented value, so with kp at 2 the type csv produces
            // the name for 3 and kp stays 3.
            if (string.IsNullOrEmpty(exportType))
            {
                ResetFileCount();
                return string.Format(bg.brd(), ko = ko + 1);
            }
            else
                return string.Format(bg.Ҹ(), exportType, kp = kp + 1);

        }

        /// <summary>
        /// This method is used to reset the current file count.
        /// </summary>
        private void ResetFileCount()
        {
            // ResetFileCount clears kp and MB3y8Z but not ko, so the numbering for calls without a
            // type keeps growing across resets.
            kp = 0;
            MB3y8Z = string.Empty;
        }
        #region Export Methods

        /// <summary>
        /// Each of these ten helpers compares columnType with one fixed name using an invariant,
        /// case-insensitive match; a null columnType throws NullReferenceException.
        /// </summary>
        private static bool HasMilestoneType(MetadataFormats milestone)
        {
            return milestone.columnType.Equals(bg.aal(), StringComparison.InvariantCultureIgnoreCase);
        }

        private static bool HasDateTimeType(MetadataFormats dateTime)
        {
            return dateTime.columnType.Equals(bg.ª(), StringComparison.InvariantCultureIgnoreCase);
        }

        private static bool HasRuleType(MetadataFormats rule)
        {
            return rule.columnType.Equals(bg.aak(), StringComparison.InvariantCultureIgnoreCase);
        }

        private static bool HasSingleLineOfTextType(MetadataFormats singleLineOfText)
        {
            return singleLineOfText.columnType.Equals(bg.aaj(), StringComparison.InvariantCultureIgnoreCase);
        }

        private static bool HasTotalType(MetadataFormats total)
        {
            return total.columnType.Equals(bg.aai(), StringComparison.InvariantCultureIgnoreCase);
        }

        private static bool HasSingleLineOfTextMultipleType(MetadataFormats singleLineOfTextMultiple)
        {
            return singleLineOfTextMultiple.columnType.Equals(bg.aah(), StringComparison.InvariantCultureIgnoreCase);
        }

        private static bool HasCounterType(MetadataFormats counter)
        {
            return counter.columnType.Equals(bg.aag(), StringComparison.InvariantCultureIgnoreCase);
        }

        private static bool HasHyperlinkPictureType(MetadataFormats hyperlinkPicture)
        {
            return hyperlinkPicture.columnType.Equals(bg.aaf(), StringComparison.InvariantCultureIgnoreCase);
        }

        private static bool HasBooleanType(MetadataFormats booleanValue)
        {
            return booleanValue.columnType.Equals(bg.aae(), StringComparison.InvariantCultureIgnoreCase);
        }

        private static bool HasPictureType(MetadataFormats picture)
        {
            return picture.columnType.Equals(bg.aad(), StringComparison.InvariantCultureIgnoreCase);
        }
        #endregion 


        /// <summary>
        /// Field&lt;string&gt; returns null when the bg.ahh() value is DBNull.
        /// </summary>
        private static string GetSearchResultValue(DataRow searchResultRow)
        {
            return searchResultRow.Field<string>(bg.ahh());
        }

        /// <summary>
        /// A DBNull value in bg.ahh() makes Field&lt;string&gt; return null, and the Contains call
        /// then throws.
        /// </summary>
        private static bool HasSearchResultMarker(DataRow sorted)
        {
            return sorted.Field<string>(bg.ahh()).Contains(bg.ahi());
        }

        /// <summary>
        /// Returns the enum member name, for example ViewListItems; a value with no named member
        /// comes back as its number in text.
        /// </summary>
        private static string GetPermissionKindName(PermissionKind kinds)
        {
            return kinds.ToString();
        }

        /// <summary>
        /// StructuralObjectClass reports the directory object class of the principal, such as user
        /// or group.
        /// </summary>
        private static string GetStructuralObjectClass(System.DirectoryServices.AccountManagement.Principal x)
        {
            return x.StructuralObjectClass;
        }

        /// <summary>
        /// The match is case-sensitive and culture-aware because of
        /// StringComparison.CurrentCulture. IsMatchingScopeForSelection and
        /// GetScopeValueForSelection have the same bodies as this method and GetScopeValue, so each
        /// pair returns identical results.
        /// </summary>
        private static bool IsMatchingScope(__nb4d7df16034c50d179745818.__n60c1ef974dd1354a77bbc029 scopes)
        {
            return scopes.GetDisplayName().Equals(bg.ahg(), StringComparison.CurrentCulture);
        }

        private static string GetScopeValue(__nb4d7df16034c50d179745818.__n60c1ef974dd1354a77bbc029 scopes)
        {
            return scopes.GetObjectId();
        }

        private static bool IsMatchingScopeForSelection(__nb4d7df16034c50d179745818.__n60c1ef974dd1354a77bbc029 scopes)
        {
            return scopes.GetDisplayName().Equals(bg.ahg(), StringComparison.CurrentCulture);
        }

        private static string GetScopeValueForSelection(__nb4d7df16034c50d179745818.__n60c1ef974dd1354a77bbc029 scopes)
        {
            return scopes.GetObjectId();
        }

        /// <summary>
        /// The static constructor sets gn and go once, before the first instance is created or any
        /// static member is used.
        /// </summary>
        static ListExporter()
        {
            gn = bg.ahe();
            go = bg.ahf();
        }
    }
}
