/*
 * Writes one exported document or document version to a local path and fills in the rows of the
 * export's metadata sheet, recording the outcome in instance fields such as ResultNumber, ec,
 * ResultRemarks, eo and eb, plus running counters. SaveFileToDisk works in two phases. First it
 * identifies the item and captures its size and dates. Then it opens the target and exports
 * through a BinaryWriter with the Rest protocol, retrying with Soap when nothing was written yet.
 * CreateMetadataColumns assigns the column handles (ge, gg, gh, gi, gj, gf and the URL and
 * inheritance columns) that WriteMetadataRow later fills per item. WriteMetadataRow calls
 * PopulateFieldValues to refresh the per-field entries in gb, then writes one cell per column of
 * ColumnSet.azk. The three Initialize methods build empty DataTables with fixed schemas and
 * primary keys.
 */
using System;
using System.Data;

namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter : g, IMetadataTracker, __na963f81adc3205f5338c655e.C0mct
    {
        /// <summary>
        /// Writes one file or one file version to targetPath and sets the status fields (ResultNumber, ec,
        /// ResultRemarks, eo) used by the summary report. It returns true only when the content was written
        /// in full. sourceFile must be one of the two item types; any other type, or null, writes
        /// nothing and returns false.
        /// </summary>
        bool SaveFileToDisk(string targetPath, object sourceFile, System.DateTime createdDate, System.DateTime modifiedDate)
        {
            bool isSaved = false;
            System.IO.FileStream fileStream = null;
            System.IO.BinaryWriter writer = null;
            // The mode is always reassigned before the target is opened: CreateNew or Truncate,
            // depending on a.t.pb(targetPath).
            System.IO.FileMode fileMode = System.IO.FileMode.CreateNew;
            System.IO.Stream contentStream = null;
            bool isVersion = false;
            // Becomes true only when an export call threw. The final finally deletes the target
            // only when the save failed and this flag is set. Failures while opening the stream
            // leave it false, so those paths delete nothing.
            bool deleteOnFailure = false;
            DateTime sourceCreatedDate = DateTime.Now;
            DateTime sourceModifiedDate = DateTime.Now;
            string sourceUrl = string.Empty;
            RemoteSiteModel.DocumentRecord fileItem = null;
            RemoteSiteModel.ExportFileVersion versionItem = null;
            try
            {
                if (sourceFile != null)
                {
                    // Exact type equality is used, not "is". An object of a type derived from
                    // DocumentRecord or ExportFileVersion matches neither branch, and the method
                    // returns false.
                    if (typeof(RemoteSiteModel.DocumentRecord).Equals(sourceFile.GetType()))
                    {
                        fileItem = (RemoteSiteModel.DocumentRecord)sourceFile;
                        sourceUrl = fileItem.GetFullUrl();
                        // dz, ei, gr and eh are set before any write is attempted, so they
                        // describe this item even when the save later fails.
                        dz = targetPath;
                        ei = (string)fileItem.GetItemProperties()[b.ar.acg()];
                        // Convert.ToInt64 turns a missing (null) size property into 0. A
                        // non-numeric value throws here and is handled by the outer catch, which
                        // sets ResultNumber to -1 and returns false.
                        gr = ToKilobyteCount(System.Convert.ToInt64(fileItem.GetItemProperties()[b.ar.acu()]));
                        eh = gr.ToString();
                        // Only type-1 lists take dates from the document itself. For other list
                        // types the createdDate and modifiedDate arguments are applied after a
                        // successful save.
                        if (currentList.__n44743630dc4ac83e8f128480() == 1)
                        {
                            sourceCreatedDate = fileItem.GetTimeCreated();
                            sourceModifiedDate = fileItem.GetTimeModified();
                        }
                        // Writing later happens only if contentStream ends up non-null. If Lrplb
                        // throws, contentStream stays null, the write phase is skipped, and the -1
                        // status set in the catch is what the summary sees.
                        try
                        {
                            Lrplb();
                            contentStream = new System.IO.MemoryStream();
                        }
                        catch (System.Exception ex)
                        {
                            ResultNumber = -1;
                            ResultRemarks = b.ar.acv();
                            eo = b.ar.acw();
                            isSaved = false;
                            // No file has been opened at this point, and deleteOnFailure is still
                            // false, so a failure here leaves the disk untouched.
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.acx(), new object[] { ex.Message, sourceUrl });
                        }
                    }
                    else if (typeof(RemoteSiteModel.ExportFileVersion).Equals(sourceFile.GetType()))
                    {
                        // The version path sets isVersion, which later sends the success count to
                        // NNjy9 instead of fa or fc.
                        versionItem = (RemoteSiteModel.ExportFileVersion)sourceFile;
                        isVersion = true;
                        sourceUrl = versionItem.GetObjectUrl();
                        dz = targetPath;
                        ei = versionItem.GetObjectId().ToString();
                        gr = ToKilobyteCount(versionItem.GetObjectSize());
                        eh = gr.ToString();
                        // The created date comes from the object returned by zer9I. The modified
                        // date is the version's own creation time, so each version file carries
                        // the time that version was made.
                        sourceCreatedDate = versionItem.zer9I().GetTimeCreated();
                        sourceModifiedDate = versionItem.GetCreated();
                        try
                        {
                            Lrplb();
                            contentStream = new System.IO.MemoryStream();
                        }
                        catch (System.Exception ex)
                        {
                            ResultNumber = -1;
                            ResultRemarks = b.ar.acv();
                            eo = b.ar.acw();
                            isSaved = false;
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.acx(), new object[] { b.ar.acy(), ex.Message, sourceUrl });
                        }
                    }
                    else
                        contentStream = null;
                }

                // contentStream is non-null only after one of the two recognised branches ran
                // without throwing. For a null or other-typed sourceFile, every status field keeps
                // its previous value and the method returns false.
                if (contentStream != null)
                {
                    // When a.t.pb(targetPath) is false, the file is opened with CreateNew and
                    // counts as new (ResultNumber 1), and ec is chosen by list type here.
                    // Otherwise it is opened with Truncate and counts as overwritten (ResultNumber
                    // 3). The ec for that case is chosen in the finally, once the outcome is
                    // known.
                    if (a.t.pb(targetPath) == false)
                    {
                        fileMode = System.IO.FileMode.CreateNew;
                        ResultNumber = 1;
                        if (currentList.__n44743630dc4ac83e8f128480() == 1)
                        {
                            ec = b.ar.acz();
                        }
                        else
                        {
                            ec = b.ar.ada();
                        }
                    }
                    else
                    {
                        fileMode = System.IO.FileMode.Truncate;
                        ResultNumber = 3;
                    }
                    try
                    {
                        // Exceptions from opening the stream or creating the writer go to the
                        // typed catches after this block. Exceptions from the export calls are
                        // handled by the inner catch, which can retry.
                        fileStream = a.t.os(targetPath, fileMode);
                        writer = new System.IO.BinaryWriter(fileStream);
                        try
                        {
                            // Exactly one of fileItem and versionItem is set here, because
                            // contentStream becomes non-null only inside the branch that set one
                            // of them.
                            if (fileItem != null)
                            {
                                fileItem.Export(writer, Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.Rest);
                            }
                            else if (versionItem != null)
                            {
                                versionItem.Export(writer, Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.Rest);
                            }
                            // On success ResultNumber keeps the 1 or 3 chosen above, which decides
                            // which counters the final finally updates.
                            deleteOnFailure = false;
                            isSaved = true;
                        }
                        catch (System.Exception ex)
                        {
                            // The Rest export failed. deleteOnFailure is set at once so that,
                            // unless the retry succeeds, the final finally removes whatever was
                            // created.
                            isSaved = false;
                            deleteOnFailure = true;
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.acx(), new object[] { b.ar.adb(), ex.Message, sourceUrl });
                            try
                            {
                                // The Soap retry runs only if the failed attempt left the stream
                                // at position 0. Once any bytes were written, a second export
                                // would be appended after them. For example, a Rest failure after
                                // 4096 bytes skips the retry, marks the item failed, and leaves
                                // deleteOnFailure true so the partial file is removed.
                                if (fileStream.Position == 0)
                                {
                                    if (fileItem != null)
                                    {
                                        fileItem.Export(writer, Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.Soap);
                                    }
                                    else if (versionItem != null)
                                    {
                                        versionItem.Export(writer, Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.Soap);
                                    }
                                    deleteOnFailure = false;
                                    isSaved = true;
                                }
                                else
                                {
                                    ResultNumber = -1;
                                    ec = b.ar.adc();
                                    ResultRemarks = b.ar.acv();
                                    eo = b.ar.acw();
                                }
                            }
                            catch (System.Exception retryEx)
                            {
                                // Both protocols failed. The partial or empty file is deleted
                                // later because deleteOnFailure is true.
                                ResultNumber = -1;
                                ec = b.ar.adc();
                                ResultRemarks = b.ar.acv();
                                eo = b.ar.acw();
                                isSaved = false;
                                deleteOnFailure = true;
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.acx(), new object[] { b.ar.ade(), retryEx.Message, sourceUrl });
                            }
                        }
                    }
                    catch (System.ArgumentException ex)
                    {
                        // This catch and the ones below handle failures while opening the target
                        // or creating the writer, before any export ran. None of them set
                        // deleteOnFailure, so the target is not deleted on these paths.
                        ResultNumber = -1;
                        ec = b.ar.adc();
                        ResultRemarks = b.ar.adf();
                        eo = b.ar.acw();
                        isSaved = false;
                        string message = string.Format(b.ar.adg(), new object[] { targetPath, ex.Message });
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.adh(), message);
                    }
                    catch (System.IO.PathTooLongException ex)
                    {
                        ResultNumber = -1;
                        ec = b.ar.adc();
                        ResultRemarks = b.ar.adi();
                        isSaved = false;
                        eo = b.ar.acw();
                        string message = string.Format(b.ar.adj(), new object[] { targetPath, ex.Message });
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.acx(), message);
                    }
                    catch (System.UnauthorizedAccessException ex)
                    {
                        // Access denied on a new file (ResultNumber 1, CreateNew) is reported as
                        // -2. On an overwrite (ResultNumber 3) it is reported as -1, so the
                        // summary can tell the two apart.
                        if (ResultNumber == 1)
                        {
                            ResultNumber = -2;
                        }
                        else
                        {
                            ResultNumber = -1;
                        }
                        ec = b.ar.adc();
                        ResultRemarks = b.ar.adk();
                        // The HRESULT is written to the log message together with the target path
                        // and the exception text.
                        int hResult = System.Runtime.InteropServices.Marshal.GetHRForException(ex);
                        isSaved = false;
                        eo = b.ar.acw();
                        string message = string.Format(b.ar.adl(), new object[] { targetPath, hResult, ex.Message });
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.acx(), message);
                    }
                    catch (System.IO.IOException ex)
                    {
                        // Any other I/O failure while opening, such as a sharing violation, maps
                        // to -3.
                        ResultNumber = -3;
                        ec = b.ar.adc();
                        ResultRemarks = b.ar.adm();
                        int hResult = System.Runtime.InteropServices.Marshal.GetHRForException(ex);
                        isSaved = false;
                        eo = b.ar.acw();
                        string message = string.Format(b.ar.adn(), new object[] { targetPath, hResult, ex.Message });
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.acx(), message);
                    }
                    catch (OutOfMemoryException ex)
                    {
                        ResultNumber = -1;
                        ResultRemarks = b.ar.ado();
                        isSaved = false;
                        string message = string.Format(b.ar.adp(), new object[] { targetPath, ex.Message });
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.acx(), message);
                        eo = b.ar.acw();
                    }
                    catch (System.Exception ex)
                    {
                        ResultNumber = -1;
                        ResultRemarks = b.ar.adq();
                        string message = string.Format(b.ar.adr(), new object[] { targetPath, ex.Message });
                        eo = b.ar.acw();
                        isSaved = false;
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.acx(), message);
                    }
                    finally
                    {
                        // ResultNumber is still 3 here only when no handler above replaced it. In
                        // that case ec is chosen by list type, unless ResultRemarks already holds
                        // text, which selects a third text instead.
                        if (ResultNumber == 3)
                        {
                            if (string.IsNullOrEmpty(ResultRemarks) == true)
                            {
                                if (currentList.__n44743630dc4ac83e8f128480() == 1)
                                {
                                    ec = b.ar.ads();
                                }
                                else
                                {
                                    ec = b.ar.adt();
                                }
                            }
                            else
                            {
                                ec = b.ar.adu();
                            }
                        }
                        // Runs after success or any handled failure, so the target is released
                        // before the final finally deletes it or sets its dates. writer and
                        // fileStream are nulled so later code sees them as closed.
                        if (writer != null)
                        {
                            writer.Flush();
                            writer.Close();
                            writer = null;
                        }
                        if (fileStream != null)
                        {
                            fileStream.Dispose();
                            fileStream = null;
                        }
                        if (a.t.GVnxmZ != null)
                        {
                            a.t.GVnxmZ.Close();
                            a.t.GVnxmZ = null;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                ResultNumber = -1;
                ResultRemarks = b.ar.adq();
                eo = b.ar.acw();
                isSaved = false;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.acx(), new object[] { ex.Message, sourceUrl });
            }
            finally
            {
                // The content stream is released on every path, including when writing never
                // started.
                if (contentStream != null)
                {
                    contentStream.Close();
                    contentStream.Dispose();
                    contentStream = null;
                }
                // Dates are set only after a successful save. A type-1 list uses the item's own
                // dates (for a version, zer9I's created time and the version's created time). Any
                // other list uses the caller's dates. Each date is applied only when its Retain
                // option is on.
                if (isSaved == true)
                {
                    if (currentList.__n44743630dc4ac83e8f128480() == 1)
                    {
                        if (fz.FileOptions.RetainCreatedDate)
                        {
                            a.t.oz(targetPath, sourceCreatedDate);
                        }
                        if (fz.FileOptions.RetainModifiedDate)
                        {
                            a.t.pa(targetPath, sourceModifiedDate);
                        }
                    }
                    else
                    {
                        if (fz.FileOptions.RetainCreatedDate)
                        {
                            a.t.oz(targetPath, createdDate);
                        }
                        if (fz.FileOptions.RetainModifiedDate)
                        {
                            a.t.pa(targetPath, modifiedDate);
                        }
                    }
                    if (writer != null)
                    {
                        writer.Flush();
                        writer.Close();
                    }
                    if (fileStream != null)
                    {
                        fileStream.Dispose();
                        fileStream = null;
                    }
                    if (a.t.GVnxmZ != null)
                    {
                        a.t.GVnxmZ.Dispose();
                        a.t.GVnxmZ.Close();
                        a.t.GVnxmZ = null;
                    }

                    // Only ResultNumber 1 and 3 change totals, and both add gr to eu and ex. For
                    // example, a type-1 document with gr 12 saved to a new path adds 12 to each
                    // and 1 to fa. The same save over an existing file adds 12 to each and 1 to
                    // overwrittenCount instead.
                    switch (ResultNumber)
                    {
                        case 1:
                            eu += gr;
                            ex += gr;
                            if (isVersion)
                            {
                                NNjy9++;
                            }
                            else if (currentList.__n44743630dc4ac83e8f128480() == 1)
                            {
                                fa++;
                            }
                            else
                            {
                                ei = "";
                                fc++;
                            }
                            break;
                        case 3:
                            eu += gr;
                            ex += gr;
                            overwrittenCount++;
                            break;
                    }
                }
                else if (deleteOnFailure)
                    DeleteFileIfExists(targetPath);
            }

            // isSaved is false on every failure path and for an unrecognised item type. A file is
            // deleted only when an export call threw (deleteOnFailure) and no retry succeeded.
            return isSaved;
        }

        /// <summary>
        /// Calls a.t.JDuol on the path only when a.t.pb reports true for it. Any exception is
        /// logged and swallowed, so the caller's false result stands.
        /// </summary>
        void DeleteFileIfExists(string targetPath)
        {
            try
            {
                if (a.t.pb(targetPath))
                    a.t.JDuol(targetPath);
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.act(), new object[] { targetPath, ex.Message });
            }
        }

        /// <summary>
        /// Adds the fixed export-sheet columns, and only when the sheet writer is ready (IsSuccessful).
        /// For type 1, a physical-path column is added when files are exported. Other types get
        /// extra path and name columns. Permission columns are added only when permissions are
        /// exported and currentWeb allows it.
        /// </summary>
        void CreateMetadataColumns(RemoteSiteModel.SiteList listInfo)
        {
            // When the sheet writer is missing or not ready, no column is added and the column
            // handles keep whatever values they already had.
            if ((MetadataFileWriter != null) && (MetadataFileWriter.IsSuccessful == true))
            {
                try
                {
                    // AlternateHeaders is assigned before the first AddColumn call, so it is
                    // already in place when every fixed and field header below is added.
                    MetadataFileWriter.AlternateHeaders = fz.AlternateHeaders;
                    // ge is added for every list type and always comes first. Only ge and the
                    // physical-path column gg pass true as the third AddColumn argument. All the
                    // other columns pass false.
                    ge = MetadataFileWriter.AddColumn(b.ar.acl(), b.ar.vn(), true);
                    if ((fz.FileOptions.ExportPhysicalFile) && (listInfo.__n44743630dc4ac83e8f128480() == 1))
                    {
                        gg = MetadataFileWriter.AddColumn(b.ar.acm(), b.ar.vn(), true);
                    }
                    // For lists whose type is not 1, the URL column and gj are added.
                    // WriteMetadataRow fills them with the trimmed item path and the item's name
                    // value.
                    if (listInfo.__n44743630dc4ac83e8f128480() != 1)
                    {
                        itemUrlColumn = MetadataFileWriter.AddColumn(b.ar.acn(), b.ar.vn(), false);
                        gj = MetadataFileWriter.AddColumn(b.ar.Е(), b.ar.vn(), false);
                    }
                    if ((fz.FileOptions.ExportPhysicalFile) && (listInfo.__n44743630dc4ac83e8f128480() != 1))
                    {
                        gi = MetadataFileWriter.AddColumn(b.ar.aco(), b.ar.vn(), false);
                    }
                    gh = MetadataFileWriter.AddColumn(b.ar.acp(), b.ar.vn(), false);

                    // These permission conditions match WriteMetadataRow's, except that
                    // WriteMetadataRow also requires ExportItemPermissions. Without that option
                    // the columns exist but are not given values.
                    if ((fz.PermissionOptions.ExportPermission) && (currentWeb.__n3bb7b983834f2523ff7a01f9()))
                    {
                        gf = MetadataFileWriter.AddColumn(b.ar.acq(), b.ar.vn(), false);
                        if (fz.PermissionOptions.CreateInheritedColumn)
                        {
                            inheritedPermissionColumn = MetadataFileWriter.AddColumn(b.ar.acr(), b.ar.vn(), false);
                        }
                    }

                    // Field columns are added in the order of ColumnSet.azk. WriteMetadataRow writes
                    // cell values in that same order, so both must walk the same collection.
                    MetadataFileWriter.AddColumnHeaders(ColumnSet.azk.GetEnumerator());
                }
                catch (System.ApplicationException ex)
                {
                    // Both handlers behave the same: the message is kept in azw and logged.
                    // Columns added before the failure stay in the sheet.
                    azw = ex.Message;
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.abt(), b.ar.acs(), ex.Message);
                }
                catch (System.Exception ex)
                {
                    azw = ex.Message;
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.abt(), b.ar.acs(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Prefers the value under b.ar.ach() as text. Otherwise it takes the value under
        /// b.ar.acg() with every occurrence of b.ar.acj() removed. A null table, a null value or a
        /// missing key gives an empty string.
        /// </summary>
        string GetFileReference(System.Collections.Hashtable values)
        {
            string result = string.Empty;
            try
            {
                if (values != null)
                {
                    // This overload checks ach before acg, while the ExportItem overload below
                    // checks acg first, so the same data can produce different references through
                    // the two.
                    if (values.ContainsKey(b.ar.ach()))
                    {
                        result = values[b.ar.ach()] != null ? values[b.ar.ach()].ToString() : "";
                    }
                    else if (values.Contains(b.ar.acg()))
                    {
                        result = values[b.ar.acg()] != null ? values[b.ar.acg()].ToString() : "";
                        if (string.IsNullOrEmpty(result) == false)
                        {
                            result = result.Replace(b.ar.acj(), "");
                        }
                    }
                    else
                    {
                        result = string.Empty;
                    }
                }
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.ұ(), b.ar.ack(), ex.Message);
            }
            finally
            {
                // Clearing the parameter only drops the local reference. The caller's Hashtable is
                // not changed.
                values = null;
            }
            return result;
        }

        /// <summary>
        /// Reads the reference from the item's properties, checking acg first and then ach. Unlike
        /// the Hashtable overload, it does not remove acj from the acg value.
        /// </summary>
        string GetFileReference(RemoteSiteModel.ExportItem item)
        {
            string result = string.Empty;
            try
            {
                if ((item != null) && (item.GetItemProperties() != null))
                {
                    if (item.GetItemProperties().Contains(b.ar.acg()))
                    {
                        // The value is cast, not converted. A non-string value throws
                        // InvalidCastException, which is logged, and the method returns the empty
                        // string it started with.
                        result = (string)item.GetItemProperties()[b.ar.acg()];
                    }
                    else if (item.GetItemProperties().ContainsKey(b.ar.ach()))
                    {
                        result = (string)item.GetItemProperties()[b.ar.ach()];
                    }
                    else
                    {
                        result = string.Empty;
                    }
                }
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.ұ(), b.ar.aci(), ex.Message);
            }
            finally
            {
                item = null;
            }
            return result;
        }

        /// <summary>
        /// Tries two keys in GetListItemProperties first, then one key in the field values. It returns an empty
        /// string if none is found, or if any lookup throws.
        /// </summary>
        string GetItemName(RemoteSiteModel.ExportItem item)
        {
            string result = string.Empty;
            try
            {
                // A null item, or a key present with a null value, throws inside this block. The
                // exception is logged and the empty starting value is returned.
                if (item.GetListItemProperties().Contains(b.ar.abo()))
                {
                    result = item.GetListItemProperties()[b.ar.abo()].ToString();
                }
                else if (item.GetListItemProperties().Contains(b.ar.abp()))
                {
                    result = item.GetListItemProperties()[b.ar.abp()].ToString();
                }
                else if (item.GetItemProperties().Contains(b.ar.ace()))
                {
                    result = item.GetItemProperties()[b.ar.ace()].ToString();
                }
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.ұ(), b.ar.acf(), ex.Message);
            }
            finally
            {
                item = null;
            }
            return result;
        }

        /// <summary>
        /// For each column of ColumnSet.azk, takes that column's ac entry from gb, sets its te
        /// value from itemValues or propertyValues, rewrites date values into a parsed form, and
        /// stores the entry back. Per-column failures are collected into eb. Values are stored in
        /// gb rather than returned, so WriteMetadataRow must call this method before reading te.
        /// </summary>
        void PopulateFieldValues(RemoteSiteModel.SiteList listInfo, bool useItemValues, System.Collections.Hashtable itemValues, System.Collections.Hashtable propertyValues)
        {
            object rawValue = null;
            string fieldKey = string.Empty;
            ac field;
            field = new ac();
            System.Text.StringBuilder errors = new System.Text.StringBuilder();
            System.Globalization.CultureInfo culture = System.Globalization.CultureInfo.InvariantCulture;

            try
            {
                // The list's locale is used to parse date text. If the locale id is not valid, the
                // constructor throws before the loop, the outer catch logs it, and no entry in gb
                // is updated for this row.
                culture = new System.Globalization.CultureInfo(listInfo.GetLocaleId(), false);
                foreach (RemoteSiteModel.RemoteListField column in ColumnSet.azk)
                {
                    field = new ac();
                    fieldKey = column.GetInternalName();
                    // Every column key in ColumnSet.azk must already have an entry in gb. The entry
                    // is updated and stored back at the same key.
                    field = (ac)gb[fieldKey];
                    rawValue = null;
                    // In item-values mode only itemValues is read, keyed by internal name. The
                    // continue below means propertyValues is never consulted. A missing key reads
                    // as null from the Hashtable indexer.
                    if (useItemValues)
                    {
                        try
                        {
                            if (itemValues != null)
                            {
                                rawValue = itemValues[fieldKey];
                            }
                        }
                        catch (System.Exception ex)
                        {
                            errors.AppendFormat(b.ar.aca(), column.BYp5WZ(), ex.Message);
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.acb(), new object[] { column.BYp5WZ(), fieldKey, field.eHtMe, ex.Message });
                        }
                        finally
                        {
                            // Assigned in finally, so te is replaced even when the lookup threw.
                            // It then holds null, and the row gets an empty cell for this column.
                            field.te = rawValue;
                            if (rawValue != null)
                            {
                                // Two fPbqP type texts mark date fields. Their text is parsed with
                                // the list culture and AssumeUniversal, which returns local time,
                                // and is rewritten with DateTime.ToString in the current culture.
                                // Text that does not parse is kept as it was.
                                if ((field.fPbqP == b.ar.Έ()) || (field.fPbqP == b.ar.Љ()))
                                {
                                    DateTime parsedDate = DateTime.Now;
                                    if (DateTime.TryParse(field.te.ToString(), culture, System.Globalization.DateTimeStyles.AssumeUniversal, out parsedDate))
                                    {
                                        field.te = parsedDate.ToString();
                                    }
                                }
                            }

                            gb[fieldKey] = field;
                        }
                        continue;
                    }

                    // Property values are keyed by EncodeFieldName applied to field.e3qLTZ, not by
                    // the internal name used for itemValues, so the two sources use different keys
                    // for the same column.
                    if ((propertyValues != null) && (propertyValues.ContainsKey(TextUtilities.FieldNameEncoder.EncodeFieldName(field.e3qLTZ))))
                    {
                        rawValue = propertyValues[TextUtilities.FieldNameEncoder.EncodeFieldName(field.e3qLTZ)];
                        field.te = rawValue;
                        try
                        {
                            if (rawValue != null)
                            {
                                if ((field.fPbqP == b.ar.Έ()) || (field.fPbqP == b.ar.Љ()))
                                {
                                    // When eHtMe is set, exact format acc is tried first with
                                    // AdjustToUniversal, so the result stays in UTC. Next comes
                                    // format acd, then a general parse, and both of those give
                                    // local time. The first success wins, and text matching none
                                    // is left unchanged.
                                    if (field.eHtMe)
                                    {
                                        DateTime parsedDate = DateTime.Now;
                                        if (DateTime.TryParseExact(field.te.ToString(), b.ar.acc(), culture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            field.te = parsedDate.ToString();
                                        }
                                        else if (DateTime.TryParseExact(field.te.ToString(), b.ar.acd(), culture, System.Globalization.DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            field.te = parsedDate.ToString();
                                        }
                                        else if (DateTime.TryParse(field.te.ToString(), culture, System.Globalization.DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            field.te = parsedDate.ToString();
                                        }
                                    }
                                    else
                                    {
                                        DateTime parsedDate = DateTime.Now;
                                        if (DateTime.TryParse(field.te.ToString(), culture, System.Globalization.DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            field.te = parsedDate.ToString();
                                        }
                                    }
                                }
                            }
                        }
                        catch (System.Exception ex)
                        {
                            errors.AppendFormat(b.ar.aca(), column.BYp5WZ(), ex.Message);
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.acb(), new object[] { column.BYp5WZ(), fieldKey, field.eHtMe, ex.Message });
                        }
                        finally
                        {
                            gb[fieldKey] = field;
                        }
                        continue;
                    }

                    // Neither source supplied a value, so te is cleared. WriteMetadataRow then
                    // writes an empty cell rather than a value left over from the previous item.
                    field.te = rawValue;
                    gb[fieldKey] = field;
                }
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.acb(), ex.Message);
            }
            finally
            {
                // Each failing column added one formatted entry. The last two characters are
                // removed before the text is joined into eb, which WriteMetadataRow's finally
                // turns into a failed status for the row.
                if (errors.Length > 0)
                {
                    errors.Remove(errors.Length - 2, 2);
                    eb = JoinPath(errors.ToString(), eb);
                }
            }
        }

        /// <summary>
        /// Writes one sheet row for an item. First come the permission cells and the fixed path,
        /// name and reference cells, then one cell per ColumnSet.azk column in header order, and
        /// then the row is saved. ResultNumber, ec, fb and ResultRemarks record the outcome.
        /// </summary>
        void WriteMetadataRow(RemoteSiteModel.SiteList listInfo, System.Collections.Hashtable itemValues, System.Collections.Hashtable propertyValues, string itemPath, string physicalPath, System.Guid listId, bool useItemValues)
        {
            // If WriteListMetadataFile still leaves the writer null, the null check below sets
            // ResultNumber to -1, unless the permission step throws first, which is only logged.
            if (MetadataFileWriter == null)
            {
                WriteListMetadataFile(listInfo, listId);
            }
            try
            {
                // Permission cells are written only when permissions, item permissions and the
                // currentWeb check all hold. The inheritance column gets one of two texts
                // depending on uniqueRoleAssignment.
                if ((fz.PermissionOptions.ExportPermission) && (fz.PermissionOptions.ExportItemPermissions) && (currentWeb.__n3bb7b983834f2523ff7a01f9() == true))
                {
                    MetadataFileWriter.SetValue(gf, gv);
                    if (fz.PermissionOptions.CreateInheritedColumn)
                    {
                        if (uniqueRoleAssignment)
                        {
                            MetadataFileWriter.SetValue(inheritedPermissionColumn, b.ar.abm());
                        }
                        else
                        {
                            MetadataFileWriter.SetValue(inheritedPermissionColumn, b.ar.abn());
                        }
                    }
                }

                try
                {
                    if ((MetadataFileWriter != null) && (gb != null))
                    {
                        // IsList is false for type-1 lists and true for every other type, set
                        // before any fixed cell is written.
                        if (listInfo.__n44743630dc4ac83e8f128480() == 1)
                        {
                            MetadataFileWriter.IsList = false;
                        }
                        else
                        {
                            MetadataFileWriter.IsList = true;
                        }
                        MetadataFileWriter.SetValue(ge, itemPath);

                        if ((fz.FileOptions.ExportPhysicalFile) && (listInfo.__n44743630dc4ac83e8f128480() == 1))
                        {
                            MetadataFileWriter.SetValue(gg, physicalPath);
                        }

                        if (listInfo.__n44743630dc4ac83e8f128480() != 1)
                        {
                            // For lists that are not type 1, the item path is cut at the last
                            // b.ar.vp(). If the separator is absent, LastIndexOf returns -1 and
                            // Remove throws, and the catch below marks the row with ResultNumber
                            // -1.
                            itemPath = itemPath.Remove(itemPath.LastIndexOf(b.ar.vp()));
                            MetadataFileWriter.SetValue(itemUrlColumn, itemPath);
                            // The name cell prefers abo and falls back to abp. If neither key is
                            // present, the Hashtable indexer returns null and the cell is empty.
                            if (itemValues.Contains(b.ar.abo()))
                            {
                                MetadataFileWriter.SetValue(gj, itemValues[b.ar.abo()] != null ? itemValues[b.ar.abo()].ToString() : "");
                            }
                            else
                            {
                                MetadataFileWriter.SetValue(gj, itemValues[b.ar.abp()] != null ? itemValues[b.ar.abp()].ToString() : "");
                            }
                            if (fz.FileOptions.ExportPhysicalFile)
                            {
                                // Only trailing semicolons are trimmed, so a physical path list
                                // "a;b;" is written as "a;b" and inner separators stay.
                                MetadataFileWriter.SetValue(gi, physicalPath.TrimEnd(new char[1] { ';' }));
                            }
                        }
                        // Reads from propertyValues through the Hashtable overload. A null table
                        // or missing keys give an empty cell rather than an error.
                        string fileReference = GetFileReference(propertyValues);
                        MetadataFileWriter.SetValue(gh, fileReference);
                        if (MetadataFileWriter.IsSuccessful)
                        {
                            MetadataFileWriter.UpdateStartTag();
                            // When ZPW2Q is set, kr receives the list URL and azn once, and the
                            // flag is cleared so later rows skip the call until it is set again.
                            if (MetadataFileWriter.ZPW2Q)
                            {
                                kr(currentList.GetFullUrl(), MetadataFileWriter.azn);
                                MetadataFileWriter.ZPW2Q = false;
                            }
                            // Must run before the loop, which reads the te values this call has
                            // just stored in gb for the current item.
                            PopulateFieldValues(listInfo, useItemValues, itemValues, propertyValues);
                            ac field;
                            foreach (RemoteSiteModel.RemoteListField column in ColumnSet.azk)
                            {
                                try
                                {
                                    // dr holds BYp5WZ of the column being written while cells are
                                    // produced and is reset to empty after the loop.
                                    dr = column.BYp5WZ();

                                    // A missing gb entry or a null value still writes one empty
                                    // cell, so the following cells stay under their own headers.
                                    if (gb.ContainsKey(column.GetInternalName()))
                                    {
                                        field = (ac)gb[column.GetInternalName()];
                                        if (field.te != null)
                                        {
                                            // Size fields are scaled through ToKilobyteCount. If the text does
                                            // not parse, 0 is written.
                                            if ((string.Equals(field.V5SPPZ, b.ar.abq()) == true) || (string.Equals(field.V5SPPZ, b.ar.abr()) == true))
                                            {
                                                double size = 0d;
                                                if (double.TryParse(field.te.ToString(), out size) == true)
                                                {
                                                    size = ToKilobyteCount(size);
                                                }
                                                MetadataFileWriter.ButXn(size.ToString());
                                            }
                                            else if (string.Equals(field.fPbqP, b.ar.abs()) == true)
                                            {
                                                // Fields whose fPbqP equals b.ar.abs() are passed
                                                // through ld together with their column before being
                                                // written.
                                                MetadataFileWriter.ButXn(ld(column, field.te.ToString()));
                                            }
                                            else
                                            {
                                                MetadataFileWriter.ButXn(field.te.ToString());
                                            }
                                        }
                                        else
                                        {
                                            MetadataFileWriter.ButXn("");
                                        }
                                    }
                                    else
                                    {
                                        MetadataFileWriter.ButXn("");
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.abt(), b.ar.abu(), ex.Message);
                                }
                            }
                            dr = "";
                            // The row is saved only after every column has been visited. Success
                            // sets ResultNumber 1, counts the row in fb and sets ec, though the
                            // finally can still replace ec.
                            MetadataFileWriter.SaveMetadata();
                            ResultNumber = 1;
                            fb++;
                            ec = b.ar.abv();
                        }
                        else
                        {
                            // When the writer is not ready, no field cell is written and the row
                            // fails with text ban placed in eb. The finally then adds that text to
                            // ResultRemarks.
                            ResultNumber = -1;
                            eb = b.ar.ban();
                            ec = b.ar.abw();
                        }
                    }
                    else
                    {
                        ResultNumber = -1;
                        eb = b.ar.ban();
                        ec = b.ar.abw();
                    }
                }
                catch (System.Exception ex)
                {
                    ResultNumber = -1;
                    ec = b.ar.abw();
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.abt(), b.ar.abx(), ex);
                }
            }
            catch (System.Exception ex)
            {
                // Failures outside the inner try, such as in the permission cells, are only
                // logged. ResultNumber and ec keep whatever values they held before this call.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.aby(), b.ar.abx(), ex);
            }
            finally
            {
                // Any message gathered in eb marks the row as failed and is appended to ResultRemarks,
                // even when the row itself was written.
                if (eb != string.Empty)
                {
                    ec = b.ar.abw();
                    ResultRemarks = JoinPath(ResultRemarks, b.ar.abz() + eb);
                }
            }
        }


        /// <summary>
        /// Creates fr with three text columns keyed on zu. Adding a second row with the same zu
        /// value throws ConstraintException. A failure while building is logged and leaves fr as
        /// far as it got.
        /// </summary>
        void InitializeLookupTable()
        {
            try
            {
                fr = new DataTable();
                fr.Columns.Add(new DataColumn(b.ar.zu(), typeof(string)));
                fr.Columns.Add(new DataColumn(b.ar.aas(), typeof(string)));
                fr.Columns.Add(new DataColumn(b.ar.aat(), typeof(string)));
                fr.PrimaryKey = new DataColumn[] { fr.Columns[b.ar.zu()] };
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.abl(), ex.Message);
            }
        }

        /// <summary>
        /// Creates ft with four text columns keyed on zj. It shares the aas and aat column names
        /// with fr, and failures are only logged.
        /// </summary>
        void InitializeMappingTable()
        {
            try
            {
                ft = new DataTable();
                ft.Columns.Add(new DataColumn(b.ar.zj(), typeof(string)));
                ft.Columns.Add(new DataColumn(b.ar.zk(), typeof(string)));
                ft.Columns.Add(new DataColumn(b.ar.aas(), typeof(string)));
                ft.Columns.Add(new DataColumn(b.ar.aat(), typeof(string)));
                ft.PrimaryKey = new DataColumn[] { ft.Columns[b.ar.zj()] };
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.abk(), ex.Message);
            }
        }

        /// <summary>
        /// Creates fs with 24 columns: 4 int, 5 double and 15 text, in the order added here, which
        /// is the DataTable's column order. The key combines zu and aac, so two rows may share zu
        /// when their aac values differ, while a repeated pair throws ConstraintException.
        /// </summary>
        void InitializeReportTable()
        {
            try
            {
                fs = new DataTable();
                fs.Columns.Add(new DataColumn(b.ar.zs(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.zt(), typeof(int)));
                fs.Columns.Add(new DataColumn(b.ar.zu(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.zv(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.zw(), typeof(int)));
                fs.Columns.Add(new DataColumn(b.ar.zx(), typeof(int)));
                fs.Columns.Add(new DataColumn(b.ar.zy(), typeof(double)));
                fs.Columns.Add(new DataColumn(b.ar.zz(), typeof(double)));
                fs.Columns.Add(new DataColumn(b.ar.aaa(), typeof(double)));
                fs.Columns.Add(new DataColumn(b.ar.aab(), typeof(double)));
                fs.Columns.Add(new DataColumn(b.ar.aad(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.aae(), typeof(double)));
                fs.Columns.Add(new DataColumn(b.ar.aac(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.aaf(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.aag(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.aah(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.aai(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.aaj(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.xf(), typeof(int)));
                fs.Columns.Add(new DataColumn(b.ar.aak(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.aal(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.aam(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.abd(), typeof(string)));
                fs.Columns.Add(new DataColumn(b.ar.aan(), typeof(string)));
                fs.PrimaryKey = new DataColumn[] { fs.Columns[b.ar.zu()],fs.Columns[b.ar.aac()] };
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.abj(), ex.Message);
            }
        }
    }
}
