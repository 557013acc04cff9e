/*
 * Builds the column set for a metadata import and prepares the remote list the import writes to.
 * la and lb read the lookup file through _taskSettings.Lookup.ef, keep the read table in
 * ImportedMetadataTable and fill go with the columns to import, while n7MJd fills go from folder
 * and file metadata held in the settings instead. GetList opens a remote list through a
 * WebConnection, applies date, time and taxonomy settings, replaces _x64updater and drops
 * _listCache. CacheList then rebuilds _listCache from go and the column mappings in hd, and runs
 * PerformLocalCaching. la, lb, n7MJd, GetList and li log their failures and report them through a
 * return value or an out or ref message instead of throwing.
 */
using System;
using nAcC5;
using __nd696e69bc17857f94b8e2375;

namespace ListUpdaterEngine
{
    public partial class TaskRunnerCore : n, __nd696e69bc17857f94b8e2375.C0mct
    {
        /// <summary>
        /// Reads the metadata file named in the lookup settings and decides which columns go into
        /// go; returns true only when ef reports success and the column list has been built.
        /// </summary>
        private bool la()
        {
            try
            {
                // ef reads the given file and sheet; on success its table is exposed as bam and is
                // kept as ImportedMetadataTable.
                if (_taskSettings.Lookup.ef(_taskSettings.Lookup.MetadataFile, _taskSettings.Lookup.MetadataSheet))
                {
                    metadataFileStatus = b.y.anu();
                    ImportedMetadataTable = _taskSettings.Lookup.bam;
                    // go is replaced rather than cleared, so each successful read starts a fresh
                    // column list.
                    go = new System.Collections.Generic.List<System.Data.DataColumn>();
                    // Because && binds tighter than ||, this reads as UseModel, or else
                    // UseTemplate together with template name b.y.anv() and ImportAll; in those
                    // cases every imported column is kept as it is.
                    if (_taskSettings.Lookup.MappingOption == Pelvera.DocKIT.AllList.Updating.Model.MappingOptions.UseModel || _taskSettings.Lookup.MappingOption == Pelvera.DocKIT.AllList.Updating.Model.MappingOptions.UseTemplate && _taskSettings.Lookup.TemplateName == b.y.anv() && _taskSettings.Lookup.MetadataOption == Pelvera.DocKIT.AllList.Updating.Model.MetadataOptions.ImportAll)
                    {
                        foreach (System.Data.DataColumn dataColumn in ImportedMetadataTable.Columns)
                        {
                            go.Add(dataColumn);
                        }
                    }
                    else
                    {
                        // Destination and source names are gathered so that imported columns
                        // already covered by a mapping are not added a second time.
                        System.Collections.Generic.List<string> sourceColumns = new System.Collections.Generic.List<string>();
                        System.Collections.Generic.List<string> destinationColumns = new System.Collections.Generic.List<string>();
                        switch (_taskSettings.Lookup.MetadataOption)
                        {
                            case Pelvera.DocKIT.AllList.Updating.Model.MetadataOptions.ImportAll:
                                // Example: mappings (Source A, Destination Title, type b.y.aed())
                                // and (Source B, Destination Dept, another type), with imported
                                // columns A, B, Title and Extra, give go = new Title, then B and
                                // Extra. A is skipped as a matching source and Title as a
                                // destination, while B stays because only sources of matching
                                // mappings are recorded.
                                foreach (Pelvera.DocKIT.Controls.MappingColumns Mappingcolumn in hd.ColumnMapping.Columns)
                                {
                                    destinationColumns.Add(Mappingcolumn.Destination);
                                    if (System.String.Equals(Mappingcolumn.type, b.y.aed(), System.StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // A new, unattached DataColumn named after the destination
                                        // is added, not the imported column.
                                        go.Add(new System.Data.DataColumn(Mappingcolumn.Destination));
                                        sourceColumns.Add(Mappingcolumn.Source);
                                    }
                                }
                                foreach (System.Data.DataColumn column in ImportedMetadataTable.Columns)
                                {
                                    if (!destinationColumns.Contains(column.ColumnName) && !sourceColumns.Contains(column.ColumnName))
                                    {
                                        go.Add(column);
                                    }
                                }
                                break;
                            // ImportSelected keeps only the destinations of mappings whose type
                            // matches b.y.aed(), and no imported column. Any other MetadataOption
                            // value leaves go empty but still returns true.
                            case Pelvera.DocKIT.AllList.Updating.Model.MetadataOptions.ImportSelected:
                                foreach (Pelvera.DocKIT.Controls.MappingColumns t in hd.ColumnMapping.Columns)
                                    if (System.String.Equals(t.type, b.y.aed(), System.StringComparison.InvariantCultureIgnoreCase))
                                        go.Add(new System.Data.DataColumn(t.Destination));
                                break;
                        }
                    }
                    return true;
                }
            }
            catch (System.Exception ex)
            {
                // Any exception is logged and counted. The status then tells whether the file is
                // missing or carries the trimmed exception text.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.any(), ex.Message);
                taskErrorCount++;
                if (!System.IO.File.Exists(_taskSettings.Lookup.MetadataFile))
                {
                    metadataFileStatus = b.y.anx();
                }
                else
                {
                    metadataFileStatus = ex.Message.Trim();
                }
            }
            // Also reached when ef reports failure without throwing; in that case metadataFileStatus and go
            // keep their earlier values.
            return false;
        }
        /// <summary>
        /// Uses the same column selection as la, but the read is paged and the number of rows is
        /// reported through rowsCount.
        /// </summary>
        private bool lb(out long rowsCount)
        {
            // The out parameter gets a value up front, so it is assigned even on the catch path.
            rowsCount = 0;
            // Paging is switched on before the read and stays on whatever the outcome.
            _taskSettings.Paginate = true;
            try
            {
                // The ef overload with an out count writes the row count straight into rowsCount.
                if (_taskSettings.Lookup.ef(_taskSettings.Lookup.MetadataFile, _taskSettings.Lookup.MetadataSheet, out rowsCount))
                {
                    metadataFileStatus = b.y.anu();
                    ImportedMetadataTable = _taskSettings.Lookup.bam;
                    go = new System.Collections.Generic.List<System.Data.DataColumn>();
                    // Same rule as in la: UseModel, or UseTemplate with template b.y.anv() and
                    // ImportAll, keeps every imported column.
                    if (_taskSettings.Lookup.MappingOption == Pelvera.DocKIT.AllList.Updating.Model.MappingOptions.UseModel || _taskSettings.Lookup.MappingOption == Pelvera.DocKIT.AllList.Updating.Model.MappingOptions.UseTemplate && _taskSettings.Lookup.TemplateName == b.y.anv() && _taskSettings.Lookup.MetadataOption == Pelvera.DocKIT.AllList.Updating.Model.MetadataOptions.ImportAll)
                    {
                        foreach (System.Data.DataColumn dataColumn in ImportedMetadataTable.Columns)
                        {
                            go.Add(dataColumn);
                        }
                    }
                    else
                    {
                        System.Collections.Generic.List<string> sourceColumns = new System.Collections.Generic.List<string>();
                        System.Collections.Generic.List<string> destinationColumns = new System.Collections.Generic.List<string>();
                        switch (_taskSettings.Lookup.MetadataOption)
                        {
                            case Pelvera.DocKIT.AllList.Updating.Model.MetadataOptions.ImportAll:
                                // As in la, matching mappings add a new destination column, and
                                // other imported columns are kept unless their name is a recorded
                                // destination or a matching source.
                                foreach (Pelvera.DocKIT.Controls.MappingColumns Mappingcolumn in hd.ColumnMapping.Columns)
                                {
                                    destinationColumns.Add(Mappingcolumn.Destination);
                                    if (System.String.Equals(Mappingcolumn.type, b.y.aed(), System.StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        go.Add(new System.Data.DataColumn(Mappingcolumn.Destination));
                                        sourceColumns.Add(Mappingcolumn.Source);
                                    }
                                }
                                foreach (System.Data.DataColumn column in ImportedMetadataTable.Columns)
                                {
                                    if (!destinationColumns.Contains(column.ColumnName) && !sourceColumns.Contains(column.ColumnName))
                                    {
                                        go.Add(column);
                                    }
                                }
                                break;
                            case Pelvera.DocKIT.AllList.Updating.Model.MetadataOptions.ImportSelected:
                                foreach (Pelvera.DocKIT.Controls.MappingColumns t in hd.ColumnMapping.Columns)
                                    if (System.String.Equals(t.type, b.y.aed(), System.StringComparison.InvariantCultureIgnoreCase))
                                        go.Add(new System.Data.DataColumn(t.Destination));
                                break;
                        }
                    }

                    return true;
                }
            }
            catch (System.Exception ex)
            {
                // Logged with b.y.anw() where la uses b.y.any(); otherwise handled as in la.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.anw(), ex.Message);
                taskErrorCount++;
                if (!System.IO.File.Exists(_taskSettings.Lookup.MetadataFile))
                {
                    metadataFileStatus = b.y.anx();
                }
                else
                {
                    metadataFileStatus = ex.Message.Trim();
                }
            }

            // Reached after a caught exception or when ef returns false.
            return false;
        }

        /// <summary>
        /// Builds go from the folder and file metadata in the task settings instead of a file,
        /// keeping each set in its own one-row table.
        /// </summary>
        private bool n7MJd()
        {
            try
            {
                // All three are replaced on each call, so folder and file values from an earlier
                // call do not carry over.
                go = new System.Collections.Generic.List<System.Data.DataColumn>();
                _folderMetadataTable = new System.Data.DataTable();
                _fileMetadataTable = new System.Data.DataTable();
                System.Data.DataColumn dc = null;
                // One row is prepared before the columns exist, and it is filled as each column is
                // added.
                System.Data.DataRow dr = _folderMetadataTable.NewRow();

                foreach (Pelvera.DocKIT.AllList.Updating.Model.FolderMetadata FolderMetadata in _taskSettings.FolderMetadataColumns)
                {
                    dc = new System.Data.DataColumn();
                    dc.ColumnName = FolderMetadata.ColumnName;
                    // Two entries with the same ColumnName make Columns.Add throw, which lands in
                    // the catch below and returns false.
                    _folderMetadataTable.Columns.Add(dc);
                    dr[dc.ColumnName] = FolderMetadata.Value;
                }
                // The row is added only when there is at least one folder column, so an empty list
                // leaves a table with no rows.
                if (_taskSettings.FolderMetadataColumns != null && _taskSettings.FolderMetadataColumns.Count > 0)
                {
                    _folderMetadataTable.Rows.Add(dr);
                }
                dr = _fileMetadataTable.NewRow();
                foreach (Pelvera.DocKIT.AllList.Updating.Model.FileMetadata FileMetadata in _taskSettings.FileMetadataColumns)
                {
                    dc = new System.Data.DataColumn();
                    dc.ColumnName = FileMetadata.ColumnName;
                    _fileMetadataTable.Columns.Add(dc);
                    dr[dc.ColumnName] = FileMetadata.Value;
                }
                if (_taskSettings.FileMetadataColumns != null && _taskSettings.FileMetadataColumns.Count > 0)
                {
                    _fileMetadataTable.Rows.Add(dr);
                }
                // go lists the folder columns first and the file columns after them, each in
                // settings order.
                foreach (System.Data.DataColumn column in _folderMetadataTable.Columns)
                {
                    go.Add(column);
                }
                foreach (System.Data.DataColumn column in _fileMetadataTable.Columns)
                {
                    go.Add(column);
                }

                return true;
            }
            catch (System.Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.ant(), ex.Message);
                // After a failure, go and the two tables may hold only the columns added before
                // the exception.
                taskErrorCount++;
            }
            return false;
        }

        /// <summary>
        /// Reads false while _x64updater is null.
        /// </summary>
        private bool bau { get { return _x64updater == null ? false : _x64updater.bbs; } }

        private bool bav { get { return false; } }

        /// <summary>
        /// Opens the list at fileName over connection and returns it with the task settings
        /// applied, or returns null and sets errormessage when opening fails.
        /// </summary>
        private RemoteSiteModel.SiteList GetList(string fileName, RemoteConnection.WebConnection connection, ref string errormessage)
        {
            RemoteSiteModel.ConnectedSiteInfo reader = null;
            RemoteSiteModel.SiteList document = null;
            string error = "";
            try
            {
                // Connection text goes into the local error variable; errormessage is set only in
                // the catch blocks below.
                reader = connection.ConnectToWeb(fileName, ref error, null);
                reader.SetButtonSettings(_taskSettings.Metadata.AllowFillInSettings);

                // The list is read through the site reader. The reader is disposed in the finally
                // block, after the updater below has been built from its object URL.
                document = reader.GetList(fileName);
                if (document != null)
                {
                    try
                    {
                        // Settings are applied to the document before it is returned. If any step
                        // throws, the conversion value falls back to 100 and UseDistinuguisedNameForSecurityDistributionGroupInSP2010 is forced true.
                        document.SetButtonSettings(_taskSettings.Metadata.AllowFillInSettings);
                        document.SetDateFormat(_taskSettings.Lookup.DateFormat);
                        document.SetTimeFormat(_taskSettings.Lookup.TimeFormat);
                        // The taxonomy fetch count and
                        // UseDistinuguisedNameForSecurityDistributionGroupInSP2010 both come from
                        // a new TaskManager instance.
                        __nd696e69bc17857f94b8e2375.TaskManager xConverter = new __nd696e69bc17857f94b8e2375.TaskManager();
                        document.SetDefaultTaxonomyFetchCount(xConverter.MaxTaxonomyRetrieveCount());
                        UseDistinuguisedNameForSecurityDistributionGroupInSP2010 = xConverter.UseDistinuguisedNameForSecurityDistributionGroupInSP2010();
                    }
                    catch (System.Exception Ex)
                    {
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.ή(), b.y.anq(), fileName, reader.GetObjectUrl(), Ex.Message);
                        document.SetDefaultTaxonomyFetchCount(100);
                        UseDistinuguisedNameForSecurityDistributionGroupInSP2010 = true;
                    }
                    try
                    {
                        if (_x64updater != null)
                        {
                            // Only one _x64updater is kept. The previous one is disposed before it is
                            // replaced, and a failed creation leaves _x64updater null so bau reads false.
                            _x64updater.Dispose();
                            _x64updater = null;
                        }
                        // The updater is built from the list's object URL and the same connection,
                        // so bau reports its bbs state for this list.
                        _x64updater = new b.SPMetadataRemoteUpdater(reader.GetObjectUrl(), connection);
                    }
                    catch (System.Exception t)
                    {
                        _x64updater = null;
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.anr(), fileName, reader.GetObjectUrl(), t.Message);
                    }
                    finally
                    {
                        // ls runs whether or not _x64updater could be created.
                        ls();
                    }
                }
                // _listCache is disposed on every path that returns normally, even when no document was
                // read, so it must be rebuilt (see CacheList) before it is used again.
                if (_listCache != null)
                {
                    _listCache.Dispose();
                    _listCache = null;
                }
                return document;
            }
            catch (System.Web.Services.Protocols.SoapException soapEx)
            {
                // A SOAP fault carries its server text in Detail, which is used instead of the
                // exception message when present.
                errormessage = soapEx.Detail != null ? soapEx.Detail.InnerText : soapEx.Message;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.ans(), b.y.ή(), fileName, errormessage, soapEx.Message);
            }
            catch (System.Exception e)
            {
                errormessage = e.Message;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.ans(), b.y.ή(), fileName, e.Message);
            }
            finally
            {
                // The reader is disposed on success and failure alike; document is not disposed
                // because it is handed to the caller.
                if (reader != null)
                {
                    reader.Dispose();
                    reader = null;
                }
            }

            // Reached only after one of the catch blocks.
            return null;
        }

        /// <summary>
        /// Rebuilds _listCache for _destinationList from the current mappings. When
        /// _destinationList is null, it does nothing and leaves the old cache in place.
        /// </summary>
        private void CacheList()
        {
            if (_destinationList != null)
            {
                if (_listCache != null)
                {
                    _listCache.Dispose();
                    _listCache = null;
                }
                // gp and HCi25 are new lists on each call, so names from an earlier run cannot
                // leak in.
                gp = new System.Collections.Generic.List<string>();
                HCi25 = new System.Collections.Generic.List<string>();
                // With hd null, both lists stay empty and the cache is still built.
                if (hd != null)
                {
                    foreach (Pelvera.DocKIT.Controls.MappingColumns Mappingcolumn in hd.ColumnMapping.Columns)
                    {
                        string mappingType = Mappingcolumn.type;
                        // For mappings of type b.y.agz(), trimmed destinations go into gp,
                        // skipping names that end with b.y.aij() and duplicates. For example,
                        // destinations Title and " Title " yield a single entry, Title.
                        if (mappingType == b.y.agz())
                        {
                            string strSrcName = Mappingcolumn.Destination;
                            if (strSrcName.Trim().EndsWith(b.y.aij()))
                                continue;
                            if (gp.Contains(strSrcName.Trim()))
                                continue;
                            gp.Add(strSrcName.Trim());
                        }
                        else if (mappingType == b.y.aha())
                        {
                            // For mappings of type b.y.aha(), trimmed destinations that do not end
                            // with b.y.aij() go into HCi25, once each.
                            string strTargetName = Mappingcolumn.Destination;
                            if (!strTargetName.Trim().EndsWith(b.y.aij()))
                            {
                                if (!HCi25.Contains(strTargetName.Trim()))
                                    HCi25.Add(strTargetName.Trim());
                            }
                        }
                    }
                }
                // _listCache is rebuilt from the current mappings and is processed right away.
                _listCache = new eVnf1Z(this._destinationList, this._taskSettings, this.go, this.gp, this.HCi25, this.DHnxq, this.verifySystemUserUpdate);
                PerformLocalCaching();
            }
        }

        /// <summary>
        /// True only when the evaluation restrictor allows file import, bba is true and bbb is
        /// false.
        /// </summary>
        private bool CanProceed { get { return Pelvera.Windows.Application.Usage.EvalRestrictor.CanAllowFileImport == true && bba == true && bbb == false; } }

        /// <summary>
        /// Turns a size in kilobytes into whole megabytes: zero or less gives 0, anything up to
        /// 1024 gives 1, and larger sizes are divided by 1024 and rounded.
        /// </summary>
        private double le(double kbytes)
        {
            if (kbytes <= 0)
            {
                return 0;
            }
            if (kbytes <= 1024)
            {
                return 1;
            }
            // Math.Round rounds halves to even: 1536 gives 1.5 and becomes 2, 2560 gives 2.5 and
            // becomes 2, and 3000 gives about 2.93 and becomes 3.
            return System.Math.Round(kbytes / 1024);
        }

        /// <summary>
        /// Caches the data of each field in the cache's bbo collection under _taskRunUpdationPath,
        /// updating the progress display for each field, then applies the reference field.
        /// </summary>
        private void PerformLocalCaching()
        {
            try
            {
                if (_listCache != null)
                {
                    foreach (RemoteSiteModel.RemoteListField value in _listCache.bbo)
                    {
                        // A failure on one field is logged, and the loop moves on to the next
                        // field.
                        try
                        {
                            _actionName = b.y.ano();
                            _actionSource = value.GetDisplayName();
                            // _actionDestination must hold _taskRunUpdationPath before UpdateImportProcessUI runs. The same _taskRunUpdationPath is then passed to the
                            // value.
                            _actionDestination = _taskRunUpdationPath;
                            UpdateImportProcessUI();
                            value.LocalCacheAllData(_taskRunUpdationPath);
                        }
                        catch(System.Exception ex)
                        {
                            // The log entry names the field through BYp5WZ and gives the
                            // destination list URL.
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.anp(), value.BYp5WZ(), _destinationList.GetFullUrl(), ex.Message);
                        }
                    }

                    // rj is applied only when _referenceField exists and its check returns true.
                    if (_referenceField != null && _referenceField.__ncf41e033f3c781e2bc94b62d())
                    {
                        _listCache.rj(_referenceField);
                    }
                }
            }
            catch (System.Exception e)
            {
                // Catches failures outside the per-field try, such as those from enumerating bbo
                // or from rj.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.anp(), e.Message);
            }
        }

        /// <summary>
        /// Joins a site URL and a folder, appending b.y.agp() only when the URL is not empty and
        /// does not already end with b.y.aay(); an empty URL returns the folder alone.
        /// </summary>
        private string lf(string siteUrl, string folder)
        {
            string strSiteURL = siteUrl;
            if (strSiteURL != string.Empty && !strSiteURL.EndsWith(b.y.aay()))
            {
                strSiteURL += b.y.agp();

            }
            strSiteURL += folder;
            return strSiteURL;
        }

        /// <summary>
        /// Same table as the F0Iah field; li adds its three columns through this property when
        /// F0Iah has none.
        /// </summary>
        public System.Data.DataTable PropertiesTable
        {
            get { return F0Iah; }
            set { F0Iah = value; }
        }
        /// <summary>
        /// Expands the tokens in token against currentRow and returns the result, which is also
        /// kept in IivfM. On any exception it returns an empty string and puts the message in
        /// errorMessage.
        /// </summary>
        public string li(string token, System.Data.DataRow currentRow, out string errorMessage)
        {
            try
            {
                string strValue = string.Empty;
                // The working text is rebuilt by joining what sLAwDZ yields for each part parsed
                // from token.
                foreach (SharedControls.cx3Pl child in SharedControls.__n4a0b8d38580673a47dc1a55d.S3kjO(token))
                {
                    strValue += child.sLAwDZ();
                }
                System.Text.RegularExpressions.Match match = gg.Match(strValue);
                // The three columns are added only on a call that finds the table without columns.
                if (F0Iah.Columns.Count == 0)
                {
                    PropertiesTable.Columns.Add(b.y.anm());
                    PropertiesTable.Columns.Add(b.y.ann());
                    PropertiesTable.Columns.Add(b.y.Һ());
                }
                // Each pass replaces every occurrence of the matched text with lj's value for the
                // two captured groups, then rescans from the start. The loop ends once gg no
                // longer matches.
                while (match.Success)
                {
                    string replacementItem = lj(match.Groups[1].Value, match.Groups[2].Value, currentRow);
                    // When the replacement holds a '(' or ')', b.y.amf() and b.y.amh() are swapped
                    // for b.y.ame() and b.y.amg(), so gg sees the substituted form while the loop
                    // runs. The swap is undone after the loop.
                    if (replacementItem.IndexOf('(') >= 0)
                        replacementItem = replacementItem.Replace(b.y.amf(), b.y.ame());
                    if (replacementItem.IndexOf(')') >= 0)
                        replacementItem = replacementItem.Replace(b.y.amh(), b.y.amg());
                    strValue = strValue.Replace(match.Value, replacementItem);
                    replacementItem = string.Empty;
                    match = gg.Match(strValue);
                }
                errorMessage = string.Empty;
                // Object.Equals compares the boxed value, so this holds only when gi is a boolean
                // true. In that case the expanded text is dropped and an empty string is returned.
                if (System.Object.Equals(gi, true))
                {
                    IivfM = string.Empty;
                }
                else
                {
                    IivfM = strValue;
                }
                // Reverses the substitutions made inside the loop, on the returned value only.
                if (IivfM.Contains(b.y.ame()))
                    IivfM = IivfM.Replace(b.y.ame(), b.y.amf());
                if (IivfM.Contains(b.y.amg()))
                    IivfM = IivfM.Replace(b.y.amg(), b.y.amh());
            }
            catch (System.Exception e)
            {
                // IivfM is cleared too, so a failed expansion never leaves the previous result in
                // the field.
                IivfM = "";
                errorMessage = e.Message;
            }
            return IivfM;
        }
    }
}
