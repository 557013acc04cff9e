/*
 * Builds each item's metadata row through MetadataFileWriter, setting fixed fields first and then
 * one value per remaining column, and keeps four in-memory DataTables that the Initialize methods
 * create and that are looked up by primary key. Stats rows in hp are added or updated per item and
 * per folder, and an item's lengths are added to ancestor rows by repeatedly cutting the last
 * segment off its web and item URLs. ho and hq can be preloaded from a spreadsheet sheet through
 * OleDb; ExportFileList writes ho and pu writes hp as delimited UTF-16 text. ExportItemMetadata
 * calls ExportListItem either once or once per view, closing the writer between views so
 * WriteItemXml opens a new one. The Initialize methods must run before the methods that use their
 * tables, because a null table throws and, inside the try blocks, the error is only logged. Most
 * methods catch every exception, log its message and return normally, so callers see failure only
 * through return values such as false or null.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;

namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter : u, __na963f81adc3205f5338c655e.C0mct, IMetadataTracker
    {
        /// <summary>
        /// Method to write the XML file in XML mode
        /// </summary>
        private void WriteItemXml(RemoteSiteModel.SiteList provider, System.Collections.Hashtable htItemValues, string itemURL, string sFileName, Guid lItemId, System.Collections.Generic.Dictionary<string, string> customValues)
        {
            // The writer is created lazily. The first item, and the first item after
            // ExportItemMetadata has closed and nulled the writer, calls WriteListMetadataFile
            // with this item's id and an empty string before any value is set.
            if (MetadataFileWriter == null)
            {
                WriteListMetadataFile(provider, lItemId, "");
            }
            // One try covers the whole row. Any exception skips the rest, including SaveMetadata,
            // so a failing item leaves no row and the caller is not told.
            try
            {
                // Item permissions are written only when both permission options are on and the
                // check on currentWeb passes; the permission column is then taken out of ColumnList so the
                // generic column loop below does not write it a second time.
                if (hw.PermissionOptions.ExportPermission && hw.PermissionOptions.ExportItemPermissions && currentWeb.__n3bb7b983834f2523ff7a01f9())
                {
                    // Hashtable returns null for a missing key, so if bg.aac() is absent the
                    // ToString call throws NullReferenceException, which is caught, and the item
                    // is not saved.
                    MetadataFileWriter.SetValue(id, qb(provider, htItemValues[bg.aac()].ToString()));
                    MetadataFileWriter.ColumnList.Remove(bg.auv());
                    // With the inherited column option on, that column is set as a fixed field and
                    // taken out of ColumnList, and itemUniqueRoleAssignment chooses which of the
                    // two bg values it gets.
                    if (hw.PermissionOptions.CreateInheritedColumn)
                    {
                        MetadataFileWriter.ColumnList.Remove(bg.auw());

                        if (itemUniqueRoleAssignment)
                        {
                            MetadataFileWriter.SetValue(inheritedPermissionColumn, bg.aux());
                        }
                        else
                        {
                            MetadataFileWriter.SetValue(inheritedPermissionColumn, bg.auy());
                        }
                     }
                }

                // Only a result of exactly 1 makes IsList false. Every other value, including 0
                // and negatives, makes it true. The same test at the next physical-file check
                // decides whether ie is set.
                if (provider.__n44743630dc4ac83e8f128480() == 1)
                {
                    MetadataFileWriter.IsList = false;
                }
                else
                {
                    MetadataFileWriter.IsList = true;
                }
                
                // ic receives the full item URL before it is shortened below, so ic and
                // itemUrlColumn hold different values.
                MetadataFileWriter.SetValue(ic, itemURL);

                if (hw.FileOptions.ExportPhysicalFile && provider.__n44743630dc4ac83e8f128480() == 1)
                {
                    MetadataFileWriter.SetValue(ie, sFileName);
                }

                // Everything from the last occurrence of bg.җ() onward is cut off. For example, if
                // that separator last starts at index 20 of a 30-character URL, 20 characters
                // remain. If the separator is missing, LastIndexOf returns -1, Remove(-1) throws
                // ArgumentOutOfRangeException, and the item is logged and skipped.
                itemURL = itemURL.Remove(itemURL.LastIndexOf(bg.җ()));

                MetadataFileWriter.SetValue(itemUrlColumn, itemURL);
               
                // The value under bg.auz() is preferred, and bg.Г() is the fallback key. Because
                // Hashtable gives null for absent keys, a missing fallback key or a null value
                // yields an empty string rather than an exception.
                if (htItemValues.Contains(bg.auz()))
                {
                    MetadataFileWriter.SetValue(ii, htItemValues[bg.auz()] != null ? htItemValues[bg.auz()].ToString() : "");
                }
                else
                {
                    MetadataFileWriter.SetValue(ii,
                                    htItemValues[bg.Г()]
                                        != null ? htItemValues[bg.Г()].ToString() : "");
                }

                    // All trailing semicolons are stripped. "a.txt;;" becomes "a.txt", and a
                    // string made only of semicolons becomes empty.
                    MetadataFileWriter.SetValue(ih, sFileName.TrimEnd(new char[] { ';' }));

                // When IsSuccessful is false, none of the column values are written and
                // SaveMetadata is not called, so the item produces no row without any error being
                // logged.
                if (MetadataFileWriter.IsSuccessful)
                {
                    // Columns in bqw have already been written as fixed fields above, so they are
                    // dropped from ColumnList. This keeps them out of the per-column loop and stops
                    // duplicate values.
                    foreach (string item in MetadataFileWriter.bqw)
                    {
                        if (MetadataFileWriter.ColumnList.Contains(item))
                        {
                            MetadataFileWriter.ColumnList.Remove(item);
                        }
                    }

                    // The Dictionary indexer throws KeyNotFoundException when bg.ava() is absent
                    // from customValues. That exception is caught and the item's row is not saved.
                    MetadataFileWriter.SetValue(ig, customValues[bg.ava()]);

                    // The four format fields ij, ik, il and im are set only for this combination
                    // of metadata type and column option. In every other mode they are left as the
                    // writer holds them.
                    if ((hw.Metadata.MetadataType == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.CreateAndManageSiteMetadata) &&
                           (hw.Metadata.ExportMetadataColumns == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.ExportAllUserDefined))
                    {
                        // All four values start as bg.Ұ(), the same default that the column loop
                        // writes for absent columns. Any key missing from customValues therefore
                        // leaves that field at the default.
                        string customCreateformat = bg.Ұ(), customManageformat = bg.Ұ(), customConfigureformat = bg.Ұ(),
                                               customReadFormat = bg.Ұ();

                        // The manage and read values are copied as given, without any lookup or
                        // formatting step.
                        if (customValues.Keys.Contains(bg.Й()))
                        {
                            customManageformat = customValues[bg.Й()];
                        }

                        if (customValues.Keys.Contains(bg.avb()))
                        {
                            customReadFormat = customValues[bg.avb()];
                        }

                        // When custom formats are configured, the node is looked up by key pair
                        // through ni; otherwise GetDefaultFormat gives the default node. With no node, the
                        // raw value is written unchanged.
                        if (customValues.Keys.Contains(bg.aax()))
                        {
                            Pelvera.SPListX.Exporting.Model.MetadataFormats matchingNode;
                            if (hw.Metadata.MetadataCustomFormats.Count > 0)
                            {
                                matchingNode = this.ni(bg.aak(), bg.aax());
                            }
                            else
                            {
                                matchingNode = this.GetDefaultFormat(bg.alj());
                            }

                            if (matchingNode != null)
                                customCreateformat = this.ng(matchingNode.customFormat,
                                   customValues[bg.aax()]);
                            else
                                customCreateformat = customValues[bg.aax()];
                        }

                        // The configure value uses the same node lookup pattern as the create
                        // value, with different key pairs and a different default. It is formatted
                        // through W8zUOZ instead of ng, and a null result from W8zUOZ falls back
                        // to the raw value, a fallback the create path does not have.
                        if (customValues.Keys.Contains(bg.avc()))
                        {
                            Pelvera.SPListX.Exporting.Model.MetadataFormats matchingNode;
                            if (hw.Metadata.MetadataCustomFormats.Count > 0)
                            {
                                matchingNode = this.ni(bg.aah(), bg.avc());
                            }
                            else
                            {
                                matchingNode = this.GetDefaultFormat(bg.aoe());
                            }
                            // The raw value is also used when no node is found, so
                            // customConfigureformat always ends up as either a formatted string or
                            // the original value.
                            if (matchingNode != null)
                            {
                                customConfigureformat = this.W8zUOZ(matchingNode.customFormat,
                                   customValues[bg.avc()]);

                                if (customConfigureformat == null)
                                {
                                    customConfigureformat = customValues[bg.avc()];
                                }
                            }
                            else
                            {
                                customConfigureformat = customValues[bg.avc()];
                            }
                        }

                        // These four SetValue calls come after every earlier fixed field and
                        // before UpdateStartTag, so all fixed values are in place when
                        // UpdateStartTag runs.
                        MetadataFileWriter.SetValue(ij, customCreateformat);
                        MetadataFileWriter.SetValue(ik, customManageformat);
                        MetadataFileWriter.SetValue(il, customConfigureformat);
                        MetadataFileWriter.SetValue(im, customReadFormat);
                    }

                    // UpdateStartTag runs once per item, after all the SetValue calls and before
                    // the first ButXn, separating the fixed fields from the per-column values that
                    // follow.
                    MetadataFileWriter.UpdateStartTag();

                    // Exactly one value is written per column in ColumnList, in its order. Columns
                    // absent from customValues get the bg.Ұ() default, so every row has the same
                    // column count as the header.
                    foreach (string itemCol in MetadataFileWriter.ColumnList)
                    {
                        // A present column is checked against two names with a case-insensitive
                        // comparison. Those two columns are reformatted exactly as the fixed
                        // create and configure fields above were, and every other present column
                        // is written raw.
                        if (customValues.Keys.Contains(itemCol))
                        {
                            // This branch repeats the configure formatting from the fixed-field
                            // section for the column form of the same key, including the fallback
                            // to the raw value when W8zUOZ returns null.
                            if (itemCol.Equals(bg.avc(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                Pelvera.SPListX.Exporting.Model.MetadataFormats matchingNode;
                                if (hw.Metadata.MetadataCustomFormats.Count > 0)
                                {
                                    matchingNode = this.ni(bg.aah(), bg.avc());
                                }
                                else
                                {
                                    matchingNode = this.GetDefaultFormat(bg.aoe());
                                }
                                if (matchingNode != null)
                                {
                                    string configCustpermissionFormat = this.W8zUOZ(matchingNode.customFormat,
                                        customValues[itemCol]);

                                    if (configCustpermissionFormat == null)
                                    {
                                        configCustpermissionFormat = customValues[itemCol];
                                    }
                                    // ButXn appends one value, and ColumnList order decides
                                    // position. Removing or reordering columns earlier changes
                                    // which value lines up with which header.
                                    MetadataFileWriter.ButXn(configCustpermissionFormat);
                                }
                                else
                                {
                                    MetadataFileWriter.ButXn(customValues[itemCol]);
                                }
                            }
                            else if (itemCol.Equals(bg.aax(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                Pelvera.SPListX.Exporting.Model.MetadataFormats matchingNode;
                                if (hw.Metadata.MetadataCustomFormats.Count > 0)
                                {
                                    matchingNode = this.ni(bg.aak(), bg.aax());
                                }
                                else
                                {
                                    matchingNode = this.GetDefaultFormat(bg.alj());
                                }
                                if (matchingNode != null)
                                {
                                    MetadataFileWriter.ButXn(this.ng(matchingNode.customFormat,
                                        customValues[itemCol]));
                                }
                                else
                                {
                                    MetadataFileWriter.ButXn(customValues[itemCol]);
                                }
                            }
                            else 
                            {
                                // Any other column present in customValues is written exactly as
                                // stored, with no formatting.
                                MetadataFileWriter.ButXn(customValues[itemCol]);
                            }
                        }
                        else
                        {
                            MetadataFileWriter.ButXn(bg.Ұ());
                        }
                    }

                    // SaveMetadata runs only after every column has a value. An exception anywhere
                    // earlier jumps to the catch, and this item's row is not saved.
                    MetadataFileWriter.SaveMetadata();
                }
            }
            catch (System.Exception exc)
            {
                 // Only the exception message is logged. The method returns normally, so the
                 // calling export goes on with the next item.
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.avd(), bg.ave(), exc.Message);
            }
        }

        /// <summary>
        /// To Initialize exported dataset
        /// </summary>
        private void InitializeAuthorTable()
        {
            try
            {
                // A new table replaces any existing one, which drops earlier rows. The table must
                // exist before LoadAuthorTable, UpsertFileRow or ExportFileList run, or their
                // calls on a null ho throw inside their own try blocks.
                ho = new DataTable();
                ho.Columns.Add(new DataColumn(bg.atl(), typeof(string)));
                ho.Columns.Add(new DataColumn(bg.auc(), typeof(string)));
                ho.Columns.Add(new DataColumn(bg.aud(), typeof(string)));
                ho.Columns.Add(new DataColumn(bg.aku(), typeof(string)));
                // Rows.Find on this table needs this primary key. Rows are unique per URL, so UpsertFileRow
                // updates in place instead of adding duplicates.
                ho.PrimaryKey = new DataColumn[]{ ho.Columns[bg.atl()]};
            }

            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.auu(), ex.Message);
            }
        }

        /// <summary>
        /// hq holds four string columns keyed by bg.atc(), so rows filled from a sheet with the
        /// same key value merge into one row.
        /// </summary>
        private void InitializePermissionTable()
        {
            try
            {
                hq = new DataTable();
                hq.Columns.Add(new DataColumn(bg.atc(), typeof(string)));
                hq.Columns.Add(new DataColumn(bg.atd(), typeof(string)));
                hq.Columns.Add(new DataColumn(bg.auc(), typeof(string)));
                hq.Columns.Add(new DataColumn(bg.aud(), typeof(string)));
                // Without this key, DataTable.Rows.Find would throw MissingPrimaryKeyException,
                // and Fill would only append rows instead of merging them.
                hq.PrimaryKey = new DataColumn[] { hq.Columns[bg.atc()] };
            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.aut(), ex.Message);
            }         
        }
        /// <summary>
        /// to initialize the exporting stats dataset
        /// </summary>
        private void InitializeStatsTable()
        {
            try
            {
                // hp holds 24 columns of string, int and double type. pu writes 23 of them by name
                // in its own order, so the order here does not decide the output column order.
                hp = new DataTable();
                
                hp.Columns.Add(new DataColumn(bg.akq(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.ahv(), typeof(int)));
                hp.Columns.Add(new DataColumn(bg.atl(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.akt(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.atm(), typeof(int)));
                hp.Columns.Add(new DataColumn(bg.atn(), typeof(int)));
                hp.Columns.Add(new DataColumn(bg.ato(), typeof(double)));
                hp.Columns.Add(new DataColumn(bg.aig(), typeof(double)));
                hp.Columns.Add(new DataColumn(bg.atp(), typeof(double)));
                hp.Columns.Add(new DataColumn(bg.atq(), typeof(double)));
                hp.Columns.Add(new DataColumn(bg.aku(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.akw(), typeof(double)));
                hp.Columns.Add(new DataColumn(bg.ahx(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.atr(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.ats(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.aip(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.att(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.akx(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.ajm(), typeof(int)));
                hp.Columns.Add(new DataColumn(bg.atu(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.atv(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.atw(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.ais(), typeof(string)));
                hp.Columns.Add(new DataColumn(bg.atx(), typeof(string)));
                // The key is the pair (bg.atl(), bg.ahx()). Every Find on hp passes an object
                // array in that order, with the web value first and the second key value next.
                hp.PrimaryKey = new DataColumn[] { hp.Columns[bg.atl()], hp.Columns[bg.ahx()] };
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.aus(), ex.Message);
            }

        }

        /// <summary>
        /// Methods writes author details
        /// </summary>
        /// <param name="webURL"></param>
        /// <param name="lModified"></param>
        /// <param name="sModifiedBy"></param>
        /// <param name="sCreatedBy"></param>
        public void UpsertFileRow(string webURL, DateTime lModified, string sModifiedBy, string sCreatedBy)
        {
            // A row is looked up by URL alone, using ho's single-column key, so a second call with
            // the same URL updates the existing row instead of adding another.
            DataRow dtRow = null;
            try
            {
              
                // Find needs InitializeAuthorTable to have run. A null ho throws
                // NullReferenceException, which is caught and logged, and nothing is recorded for
                // this URL.
                dtRow = ho.Rows.Find(webURL);
                if (dtRow == null)
                {
                    // OlSus is a shared field that is overwritten here and again in UpdateItemRow,
                    // so it only holds whichever row was touched last.
                    OlSus = ho.NewRow();
                    OlSus[bg.atl()] = webURL;
                    // The modified time is converted to UTC before formatting with bg.auq(). A
                    // DateTime whose Kind is Unspecified is treated as local time by
                    // ToUniversalTime.
                    OlSus[bg.auc()] =lModified.ToUniversalTime().ToString(bg.auq());
                    OlSus[bg.aud()] = sModifiedBy;
                    // A null sCreatedBy throws here. For a new row the exception comes before
                    // Rows.Add, so nothing is added. For an existing row the two earlier
                    // assignments stay pending, because AcceptChanges is skipped.
                    OlSus[bg.aku()] = sCreatedBy.ToString();
                    ho.Rows.Add(OlSus);
                    // AcceptChanges after each change keeps every row in the Unchanged state, so
                    // the table never carries pending edits between calls.
                    ho.AcceptChanges();
                }
                else
                {
                    OlSus = dtRow;
                    OlSus[bg.auc()] = lModified.ToUniversalTime().ToString(bg.auq());
                    OlSus[bg.aud()] = sModifiedBy;
                    OlSus[bg.aku()] = sCreatedBy.ToString();
                    ho.AcceptChanges();
                }

            }

            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.aur(), ex.Message);
            }
        }

        /// <summary>
        /// Looks for an ancestor stats row at most two levels up. Returns null when neither level
        /// has a row, or when a URL lacks the bg.acq() separator and the Substring call throws.
        /// </summary>
        private DataRow FindParentStatsRow(string sItemId, string itemURL)
        {
            DataRow dtRow =null;
            try
            {
                // Everything from the last separator onward is dropped, separator included. For
                // example, with segments A, B and C, the first try uses "A{sep}B" and the second
                // uses "A".
                int index = itemURL.LastIndexOf(bg.acq());
                
                itemURL = itemURL.Substring(0, index);
                
                dtRow = hp.Rows.Find(new object[] { sItemId, itemURL });
                if (dtRow == null)
                {
                    // The second try works on the already shortened URL. If no separator remains,
                    // Substring(0, -1) throws, and the catch returns null.
                    index = itemURL.LastIndexOf(bg.acq());
                    itemURL = itemURL.Substring(0, index);
                    dtRow = hp.Rows.Find(new object[] { sItemId, itemURL });
                }
            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.aup(), ex.Message);
            }

            return dtRow;
        }

        public void UpdateItemRow(string webUrl, string itemUrl, double fileSize, double lItemContentId, double lItemRestartLength, double lItemFileStreamLength)
        {
            DataRow dtRow = null;
            try
            {
                // The exact (webUrl, itemUrl) row is tried first and the ancestor search second.
                // If neither finds a row, nothing is updated and no size reaches the parents.
                dtRow = hp.Rows.Find(new object[] { webUrl, itemUrl });
                if (dtRow == null)
                {
                    dtRow = FindParentStatsRow(webUrl, itemUrl);
                }
                if (dtRow != null)
                {
                    // The lengths are overwritten, not added to. When the row came from
                    // FindParentStatsRow, these item values land on that ancestor's row.
                    OlSus = dtRow;
                    OlSus[bg.atl()] = webUrl;
                    OlSus[bg.ahv()] = kq;
                    OlSus[bg.ato()] = fileSize;
                    OlSus[bg.aig()] = lItemContentId;
                    OlSus[bg.atp()] = lItemRestartLength;
                    OlSus[bg.atq()] = lItemFileStreamLength;
                    OlSus[bg.ais()] = ky;
                    OlSus[bg.atx()] = kz;
                    // Changes are accepted before the parent update. Even if cutting the URLs
                    // below throws, this row keeps its new values.
                    hp.AcceptChanges();

                    int index = 0;
                    // The web URL moves up one level only when the export is not view-only, or is
                    // schema-only, and the metadata type is not View. Otherwise the parent lookup
                    // uses the same web URL.
                    if (!hw.ViewOptions.IsViewOnly || hw.ViewOptions.ViewOptionType == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataViewColumnType.ExportSchemaOnly)
                    {
                        if (hw.Metadata.MetadataType != Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.View)
                        {
                            // Trailing slashes are trimmed, and the text up to and including the
                            // last bg.җ() is kept. If that separator sits at index 12, 13
                            // characters remain. If it is missing, index is -1 and the web URL
                            // becomes empty.
                            webUrl = webUrl.TrimEnd(new char[] { '/' });
                            index = webUrl.LastIndexOf(bg.җ());
                            webUrl = webUrl.Substring(0, index + 1);
                        }
                    }
                    // The item URL loses its last segment and the separator before it. A missing
                    // separator makes Substring(0, -1) throw, which is caught after this row has
                    // already been saved.
                    index = itemUrl.LastIndexOf(bg.acq());
                    itemUrl = itemUrl.Substring(0, index);
                    // The restart and stream lengths passed here are added to every ancestor row
                    // that AddSizeToParents finds by walking up both URLs.
                    AddSizeToParents(webUrl, itemUrl, lItemRestartLength, lItemFileStreamLength);
                }
            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.auo(), ex.Message);
            }
        }

        public void AddOrUpdateItemRow(string webUrl, string itemUrl, double fileSize, double lItemContentId, double lItemRestartLength, double lItemFileStreamLength)
        {
            DataRow dtRow =null;
            try
            {

                // A stats row is added only when no row has this (webUrl, itemUrl) key. Otherwise
                // the call goes through UpdateItemRow, which also pushes sizes to the parents.
                dtRow = hp.Rows.Find(new object[] { webUrl, itemUrl });
                if (dtRow == null)
                {
                        // lb counts rows added to hp by this method and by AddFolderStats. It is
                        // incremented before the row is filled, so an exception during filling
                        // still leaves it raised.
                        lb++;
                        hr = hp.NewRow();
                        hr[bg.akq()] = la;
                        hr[bg.ahv()] = kq;
                        hr[bg.atl()] = webUrl;
                        hr[bg.akt()] = lf;
                        hr[bg.ato()] = fileSize;
                        hr[bg.aig()] = lItemContentId;
                        hr[bg.ais()] = ky;
                        hr[bg.atx()] = kz;
                        // The second key column takes ku instead of itemUrl, so a later Find with
                        // this itemUrl matches this row only when the two values are equal.
                        hr[bg.ahx()] = ku;
                        hr[bg.atm()] = 0;
                        hr[bg.atn()] = 0;
                        hr[bg.atp()] = lt;
                        // An empty or null lc gives 0. A non-numeric lc throws FormatException,
                        // which is caught, and the row is never added.
                        hr[bg.atq()] = string.IsNullOrEmpty(lc)
                            ? 0
                            : Convert.ToDouble(lc);
                        hr[bg.aku()] = ld;
                        hr[bg.akw()] = ResultNumber;
                        hr[bg.atr()] = lc;
                        hr[bg.ats()] = ResultNumber;
                        hr[bg.aip()] = ResultRemarks;
                        hr[bg.att()] = lj;
                        hr[bg.akx()] = kx;
                        hr[bg.ajm()] = OOkLy;
                        hr[bg.atu()] = kv;
                        hr[bg.atv()] = MB3y8Z;

                        // The bg.atw() column is set only when MB3y8Z has text, and it is left
                        // DBNull otherwise. When OOkLy is not 0 or lo is true, the part before the
                        // last backslash is kept, so "C:\out\list.csv" gives "C:\out". With no
                        // backslash, Substring(0, -1) throws and the row is not added.
                        if (!string.IsNullOrEmpty(MB3y8Z))
                        {
                            if (OOkLy != 0 || lo)
                            {
                                hr[bg.atw()] = MB3y8Z.Substring(0,
                                    MB3y8Z.LastIndexOf('\\'));
    
                            }
                            else
                            {
                                hr[bg.atw()] = MB3y8Z;
                            }
                        }
                        hp.Rows.Add(hr);
                        hp.AcceptChanges();
                }
                else
                {
                    // Only the exact pair (1, 1) is replaced, by lt and by the parsed lc. Any
                    // other pair, such as (1, 0), passes through unchanged to UpdateItemRow.
                    if (lItemRestartLength == 1 && lItemFileStreamLength == 1)
                    {
                        lItemRestartLength = lt;
                        lItemFileStreamLength = string.IsNullOrEmpty(lc)
                            ? 0
                            : Convert.ToDouble(lc);
                    }
                    UpdateItemRow(webUrl, itemUrl, fileSize, lItemContentId, lItemRestartLength,
                        lItemFileStreamLength);
                }
            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.aun(), ex.Message);
            }
        }

        /// <summary>
        /// Adds a folder stats row with zero counts, or adds the given counts to an existing row.
        /// iItemCount and fileCount are ignored when a new row is created, and the two lengths are
        /// ignored when a row already exists.
        /// </summary>
        private void AddFolderStats(string webUrl, string itemUrl, int iItemCount, int fileCount, double lItemRestartLength, double lItemFileStreamLength)
        {
            DataRow dtRow = null;
            DataRow dtRow1 = null;
            DataRow dtrowUpdate = null;
            try
            {

                dtRow = hp.Rows.Find(new object[] { webUrl, itemUrl });
                if (dtRow == null)
                {
                        lb++;
                        dtRow1 = hp.NewRow();
                        dtRow1[bg.akq()] = la;
                        dtRow1[bg.ahv()] = kq;
                        dtRow1[bg.atl()] = webUrl;
                        dtRow1[bg.akt()] = lf;
                        // A new folder row starts with zero for its own size, content id and both
                        // counts. Only the restart and stream lengths from the caller are stored.
                        dtRow1[bg.ato()] = 0;
                        dtRow1[bg.aig()] = 0;
                        dtRow1[bg.atm()] = 0;
                        dtRow1[bg.atn()] = 0;
                        dtRow1[bg.atp()] = lItemRestartLength;
                        dtRow1[bg.atq()] = lItemFileStreamLength;
                        dtRow1[bg.ahx()] = itemUrl;
                        dtRow1[bg.aku()] = ld;
                        dtRow1[bg.akw()] = ResultNumber;
                        dtRow1[bg.atr()] = lc;
                        dtRow1[bg.ats()] = ResultNumber;
                        dtRow1[bg.aip()] = ResultRemarks;
                        dtRow1[bg.att()] = lj;
                        dtRow1[bg.akx()] = kx;
                        dtRow1[bg.ajm()] = OOkLy;
                        dtRow1[bg.atu()] = kv;
                        dtRow1[bg.atv()] = MB3y8Z;
                        dtRow1[bg.atx()] = kz;

                        if (!string.IsNullOrEmpty(MB3y8Z))
                        {
                            if (OOkLy != 0 || lo)
                            {
                                dtRow1[bg.atw()] = MB3y8Z.Substring(0,
                                    MB3y8Z.LastIndexOf('\\'));
                            }
                            else
                            {
                                dtRow1[bg.atw()] = MB3y8Z;
                            }
                        }
                        // kv is cleared once it has been copied into the new row, so the next new
                        // row gets an empty value unless kv is set again. The row added next by
                        // AddOrUpdateItemRow does not clear it.
                        kv = "";
                        hp.Rows.Add(dtRow1);
                        hp.AcceptChanges();
                }
                else
                {
                    // The counts are added to the stored values. For example, a stored item count
                    // of 3 and an iItemCount of 2 give 5, and the file count is summed the same
                    // way.
                    object itemCountValue = dtRow[bg.atm()];
                    object fileCountValue = dtRow[bg.atn()];
                    if (itemCountValue != null && itemCountValue != DBNull.Value)
                    {
                        itemCountValue = Convert.ToInt32(itemCountValue);
                    }
                    if (fileCountValue != null && fileCountValue != DBNull.Value)
                    {
                        fileCountValue = Convert.ToInt32(fileCountValue);
                    }
                    dtrowUpdate = dtRow;
                    dtrowUpdate[bg.atl()] = webUrl;
                    dtrowUpdate[bg.atm()] = iItemCount + Convert.ToInt32(itemCountValue);
                    dtrowUpdate[bg.atn()] = fileCount + Convert.ToInt32(fileCountValue);
                    // Only the web value, the two counts and bg.akx() are refreshed on an existing
                    // row, and the other columns keep their first values.
                    dtrowUpdate[bg.akx()] = kx;
                    hp.AcceptChanges();
                }

            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.aum(), ex.Message);
            }
        }

        private void AddFolderStatsForWeb(string webUrl, string itemUrl, int iItemCount, int fileCount, double lItemRestartLength, double lItemFileStreamLength)
        {
            // Trailing slashes are trimmed first, so "…/site/" and "…/site" address the same row.
            // This wrapper has no try block, so a null webUrl throws to the caller.
            AddFolderStats(webUrl.TrimEnd(new char[] { '/' }), itemUrl, iItemCount, fileCount, lItemRestartLength, lItemFileStreamLength);
        }

        /// <summary>
        /// Removes the row keyed by sItemId and the current ku value. Returns true only when a row
        /// was found and removed, and false when none matched or an exception was logged.
        /// </summary>
        private bool RemoveStatsRow(string sItemId)
        {
            bool returnValue = false;
            try
            {
                DataRow statsRow = null;
                statsRow = hp.Rows.Find(new object[] { sItemId, ku });
                if (statsRow != null)
                {
                    hp.Rows.Remove(statsRow);
                    hp.AcceptChanges();
                    returnValue = true;
                }
            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.aul(), ex.Message);
            }
            return returnValue;
        }

        /// <summary>
        /// Adds the two lengths to the row at (webUrl, itemUrl) and then repeats the same step one
        /// level up. The walk stops at the first level with no row, or when cutting a URL throws.
        /// </summary>
        private void AddSizeToParents(string webUrl, string itemUrl, double lItemContentId, double lItemFileStreamLength)
        {
            try
            {
                DataRow statsRow =null;
                DataRow updateRow =null;
                bool bFileSizeUpdated = false;
                // The lItemContentId parameter receives the restart length from UpdateItemRow and
                // is added to bg.atp(). For example, a stored 100 plus 20 gives 120, and the next
                // ancestor also gets 20 added.
                statsRow = hp.Rows.Find(new object[] { webUrl, itemUrl});
                if (statsRow != null)
                {
                        object restartLength = statsRow[bg.atp()];
                        object streamLength = statsRow[bg.atq()];
                        if (restartLength != null && restartLength != DBNull.Value)
                        {
                            restartLength = Convert.ToDouble(restartLength);
                        }
                        if (streamLength != null && streamLength != DBNull.Value)
                        {
                            streamLength = Convert.ToDouble(streamLength);
                        }
                        // bg.atl() and bg.ahv() are overwritten on each ancestor as well, so each
                        // row touched along the way takes the current kq value.
                        updateRow = statsRow;
                        updateRow[bg.atl()] = webUrl;
                        updateRow[bg.ahv()] = kq;
                        updateRow[bg.atp()] = lItemContentId +  Convert.ToDouble(restartLength);
                        updateRow[bg.atq()] = lItemFileStreamLength + Convert.ToDouble(streamLength);
                        hp.AcceptChanges();
                        bFileSizeUpdated = true;
                    }
               

                if (bFileSizeUpdated)
                {
                    bFileSizeUpdated = false;
                    // After the slash trim the web URL keeps its last separator, so the next call
                    // trims that separator away and climbs another level. If bg.җ() is absent, the
                    // web URL becomes empty, which ends the walk when no row matches.
                    webUrl = webUrl.TrimEnd(new char[] { '/' });
                    int index = webUrl.LastIndexOf(bg.җ());
                    webUrl = webUrl.Substring(0, index + 1);
                    // A missing bg.acq() in the item URL makes Substring(0, -1) throw at that
                    // level. The exception is caught, and the levels already updated keep their
                    // added sizes.
                    index = itemUrl.LastIndexOf(bg.acq());
                    itemUrl = itemUrl.Substring(0, index);
                    // The recursion depth equals the number of consecutive ancestor rows found, so
                    // the sizes are added once to each of them.
                    AddSizeToParents(webUrl, itemUrl, lItemContentId, lItemFileStreamLength);
                }

            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.auk(), ex.Message);
            }

        }

        bool LoadAuthorTable(string dataSource)
        {
            string sheetName;
            System.Data.OleDb.OleDbDataAdapter dataAdapter = null;


            // When a.k.dm returns false for dataSource, the method returns false without building
            // a connection or touching ho.
            if (!a.k.dm(dataSource))
            {
                return false;
            }
            string extension = bg.aug();
            // The connection string is built from hm and bg values. dataSource supplies only the
            // sheet name, the text after its last bg.acq(). With no separator, LastIndexOf gives
            // -1, and the whole string becomes the sheet name.
            string connString = bg.auh() + hm + bg.aof() + extension;
            sheetName = dataSource.Substring(dataSource.LastIndexOf(bg.acq()) + 1);
            try
            {
                // A sheet name containing ']' is skipped. Nothing is loaded, yet the method still
                // returns true.
                if (sheetName.IndexOf(']') < 0)
                {
                    dataAdapter = new System.Data.OleDb.OleDbDataAdapter(string.Format(bg.aui(), sheetName), connString);
                    // Filling into ho merges rows by its primary key, so loaded rows can be
                    // updated later by UpsertFileRow.
                    dataAdapter.Fill(ho);
                    // AcceptChanges marks the loaded rows as Unchanged, matching the rows that
                    // UpsertFileRow adds.
                    ho.AcceptChanges();
                }
            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.auj(), ex.Message);
            }
            finally
            {
                // The adapter is disposed whether Fill succeeded or threw. The method returns true
                // even after a logged failure, so only a false from a.k.dm reaches the caller.
                if (dataAdapter != null)
                {
                    dataAdapter.Dispose();
                    dataAdapter = null;
                }
            }
            return true;
        }

        /// <summary>
        /// Same loading steps as LoadAuthorTable, but rows go into hq and merge on its bg.atc()
        /// key. The return value follows the same rules.
        /// </summary>
        bool LoadPermissionTable(string dataSource)
        {
            string sheetName;
            System.Data.OleDb.OleDbDataAdapter dataAdapter = null;


            if (!a.k.dm(dataSource))
            {
                return false;
            }
            string extension = bg.aug();
            string connString = bg.auh() + hm + bg.aof() + extension;
            sheetName = dataSource.Substring(dataSource.LastIndexOf(bg.acq()) + 1);
            try
            {
                if (sheetName.IndexOf(']') < 0)
                {
                    dataAdapter = new System.Data.OleDb.OleDbDataAdapter(string.Format(bg.aui(), sheetName), connString);
                    // Fill needs hq to exist. A null hq throws inside the try, which is logged,
                    // and true is still returned.
                    dataAdapter.Fill(hq);
                    hq.AcceptChanges();
                }
            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.auj(), ex.Message);
            }
            finally
            {
                if (dataAdapter != null)
                {
                    dataAdapter.Dispose();
                    dataAdapter = null;
                }
            }
            return true;
        }
		
        /// <summary>
        /// Method to write the authors related information to a CSV file.
        /// </summary>
        /// <param name="folderPath"></param>
        /// <param name="filePath"></param>
        public void ExportFileList(string folderPath, string filePath)
        {

            // Writes a header line and then one line per ho row, in the table's current row order.
            __na963f81adc3205f5338c655e.ExportClient encObj = null;
            try
            {


                // The author file is written only for these three taskMode values. For any other
                // value, this method does nothing.
                if (taskMode != bg.atz() &&
                    taskMode != bg.aua() && taskMode != bg.aex())
                {
                    return;
                }
                // Only folderPath is created. The file is opened at filePath, so writing succeeds
                // only when filePath's own directory exists.
                if (!Directory.Exists(folderPath))
                {
                    Directory.CreateDirectory(folderPath);
                }
                encObj = new __na963f81adc3205f5338c655e.ExportClient();
                // An empty delimiter is replaced by bg.Τ(). A null delimiter is not equal to
                // string.Empty, so it passes through, and string.Format renders it as empty text.
                string delimitChar = encObj.GetListDelimiter();
                if (delimitChar == string.Empty)
                {
                    delimitChar = bg.Τ();
                }
                // FileMode.Create replaces any existing file. Encoding.Unicode writes UTF-16
                // little-endian with a byte-order mark.
                using (FileStream fileStream = new FileStream(filePath, FileMode.Create))
                {
                    using (StreamWriter sw = new StreamWriter(fileStream, System.Text.Encoding.Unicode))
                    {
                        sw.WriteLine(string.Format(bg.aub(), bg.atl(), delimitChar,
                                      bg.auc(), delimitChar, bg.aud(), delimitChar, bg.aku()));
                        foreach (DataRow dr in ho.Rows)
                        {
                            // Each line formats four values with three delimiters through
                            // bg.aub(), the same pattern as the header. DBNull cells print as
                            // empty text.
                            sw.WriteLine(string.Format(bg.aub(), dr[bg.atl()].ToString(), delimitChar,
                                dr[bg.auc()].ToString(), delimitChar, dr[bg.aud()].ToString(),
                                delimitChar,
                                dr[bg.aku()].ToString()));
                        }
                        // Flush and Close run before the using blocks end. The disposal that
                        // follows has no further effect.
                        sw.Flush();
                        sw.Close();
                    }
                    fileStream.Close();
                }
            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.aue(), ex.Message);
            }
        }

        /// <summary>
        /// Method to write the export statistics to a CSV file.
        /// </summary>
        public void pu()
        {

            // Writes hp to a file named by appending bg.atj() to taskLogFolder. Plain
            // concatenation is used, so any path separator must come from one of those two values.
            __na963f81adc3205f5338c655e.ExportClient encObj = null;
            try
            {
                if (!Directory.Exists(taskLogFolder))
                {
                    Directory.CreateDirectory(taskLogFolder);
                }
                encObj = new __na963f81adc3205f5338c655e.ExportClient();
                string delimitChar = encObj.GetListDelimiter();
                if (delimitChar == string.Empty)
                {
                    delimitChar = bg.Τ();
                }
                // FileMode.CreateNew throws IOException when the file already exists. That
                // exception is caught and logged, so only the first call for a given path writes
                // anything.
                using (FileStream fileStream = new FileStream(taskLogFolder + bg.atj(), FileMode.CreateNew, FileAccess.Write))
                {
                    using (StreamWriter sw = new StreamWriter(fileStream, System.Text.Encoding.Unicode))
                    {
                        // The header and each row pass 45 arguments to bg.atk(): 23 column values
                        // with 22 delimiters between them, in the same column order on both lines.
                        sw.WriteLine(string.Format(bg.atk(), new object[] { bg.akq(), delimitChar, bg.ahv(), delimitChar, bg.atl(), delimitChar, bg.akt(), delimitChar, bg.atm(), delimitChar, bg.atn(), delimitChar, bg.ato(), delimitChar, bg.aig(), delimitChar, bg.atp(), delimitChar, bg.atq(), delimitChar, bg.ahx(), delimitChar, bg.aku(), delimitChar, bg.akw(), delimitChar, bg.atr(), delimitChar, bg.ats(), delimitChar, bg.aip(), delimitChar, bg.att(), delimitChar, bg.akx(), delimitChar, bg.ajm(), delimitChar, bg.atu(), delimitChar, bg.atv(), delimitChar, bg.atw(), delimitChar, bg.atx() }));
                        foreach (DataRow drRow in hp.Rows)
                        {
                            // Values are read by column name. DBNull cells, such as bg.atw() when
                            // it was never set, are written as empty text.
                            sw.WriteLine(string.Format(bg.atk(), new object[] { drRow[bg.akq()].ToString(), delimitChar, drRow[bg.ahv()].ToString(), delimitChar, drRow[bg.atl()].ToString(), delimitChar, drRow[bg.akt()].ToString(), delimitChar, drRow[bg.atm()].ToString(), delimitChar, drRow[bg.atn()].ToString(), delimitChar, drRow[bg.ato()].ToString(), delimitChar, drRow[bg.aig()].ToString(), delimitChar, drRow[bg.atp()].ToString(), delimitChar, drRow[bg.atq()].ToString(), delimitChar, drRow[bg.ahx()].ToString(), delimitChar, drRow[bg.aku()].ToString(), delimitChar, drRow[bg.akw()].ToString(), delimitChar, drRow[bg.atr()].ToString(), delimitChar, drRow[bg.ats()].ToString(), delimitChar, drRow[bg.aip()].ToString(), delimitChar, drRow[bg.att()].ToString(), delimitChar, drRow[bg.akx()].ToString(), delimitChar, drRow[bg.ajm()].ToString(), delimitChar, drRow[bg.atu()].ToString(), delimitChar, drRow[bg.atv()].ToString(), delimitChar, drRow[bg.atw()].ToString(), delimitChar, drRow[bg.atx()].ToString() }));
                        }
                        sw.Flush();
                        sw.Close();
                    }
                    fileStream.Close();
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.aty(),
                    ex.Message);
            }
        }

        private void InitializeContentTypeTable()
        {
            try
            {
                // The composite key is (bg.atc(), bg.atf(), bg.atd()), a string, a Guid and a
                // string, and every Find must pass values in exactly that order.
                attachmentTable = new DataTable();
                attachmentTable.Columns.Add(new DataColumn(bg.atc(), typeof(string)));
                attachmentTable.Columns.Add(new DataColumn(bg.atd(), typeof(string)));
                attachmentTable.Columns.Add(new DataColumn(bg.ate(), typeof(string)));
                attachmentTable.Columns.Add(new DataColumn(bg.atg(), typeof(string)));
                // bg.ata() is the only int column and holds the count that UpsertResultRow and
                // UpdateResultRowCount maintain.
                attachmentTable.Columns.Add(new DataColumn(bg.ata(), typeof(int)));
                attachmentTable.Columns.Add(new DataColumn(bg.atf(), typeof(System.Guid)));
                attachmentTable.PrimaryKey = new DataColumn[]
                {attachmentTable.Columns[bg.atc()], attachmentTable.Columns[bg.atf()],
                    attachmentTable.Columns[bg.atd()]};
            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.ati(), ex.Message);
            }
        }

        /// <summary>
        /// Method to update Content Type On Folders
        /// </summary>
        /// <param name="sURL"></param>
        /// <param name="sCTName"></param>
        /// <param name="sCTID"></param>
        /// <param name="gItemId"></param>
        /// <param name="sListURL"></param>
        public void UpsertResultRow(string sURL, string sCTName, string sCTID, Guid gItemId, string sListURL)
        {
            DataRow drRow = null;
            try
            {
                // On an empty table the row is added without a Find. Otherwise the key (sURL,
                // gItemId, sCTName) decides between insert and update.
                if (attachmentTable.Rows.Count > 0)
                {
                    // gItemId is boxed into the object array so the Find can match the Guid-typed
                    // key column.
                    drRow = attachmentTable.Rows.Find(new object[] { sURL, (object)gItemId, sCTName });
                    if (drRow == null)
                    {
                        ji = attachmentTable.NewRow();
                        ji[bg.atc()] = sURL;
                        ji[bg.atd()] = sCTName;
                        ji[bg.ate()] = sCTID;
                        ji[bg.atf()] = gItemId;
                        ji[bg.atg()] = sListURL;
                        // New rows start with a folder-content count of 1. Existing rows keep
                        // their count, which UpdateResultRowCount sets.
                        ji[bg.ata()] = 1;
                        attachmentTable.Rows.Add(ji);
                        attachmentTable.AcceptChanges();
                    }
                    else
                    {
                        // The update reassigns the two key columns to the values they already
                        // have, refreshes bg.ate() and bg.atg(), and leaves the count untouched.
                        ji = drRow;
                        ji[bg.atd()] = sCTName;
                        ji[bg.ate()] = sCTID;
                        ji[bg.atf()] = gItemId;
                        ji[bg.atg()] = sListURL;
                        attachmentTable.AcceptChanges();
                    }
                }
                else
                {
                    ji = attachmentTable.NewRow();
                    ji[bg.atc()] = sURL;
                    ji[bg.atd()] = sCTName;
                    ji[bg.ate()] = sCTID;
                    ji[bg.atf()] = gItemId;
                    ji[bg.atg()] = sListURL;
                    ji[bg.ata()] = 1;
                    attachmentTable.Rows.Add(ji);
                    attachmentTable.AcceptChanges();
                }
            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.ath(), ex.Message);
            }
        }

        /// <summary>
        /// Method to update Content Type On Folders
        /// </summary>
        /// <param name="sURL"></param>
        /// <param name="iFolderContent">Holds the total number of Folders below tree</param>
        public void UpdateResultRowCount(string sURL, int iFolderContent)
        {
            DataRow drRow = null;
            try
            {
                if (attachmentTable.Rows.Count > 0)
                {
                    // The scan matches on bg.atc() alone and stops at the first hit. With rows (U,
                    // g1, A) and (U, g2, B), only the first gets the new count. object.Equals
                    // compares strings exactly and case-sensitively, and with no match nothing
                    // changes.
                    foreach (DataRow row in attachmentTable.Rows)
                    {
                        if (object.Equals(row[bg.atc()], sURL))
                        {
                            drRow = row;
                            break;
                        }
                    }
                    if (drRow != null)
                    {
                        ji = drRow;
                        ji[bg.ata()] = iFolderContent;
                        attachmentTable.AcceptChanges();
                    }
                }
            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.atb(), ex.Message);
            }
        }

        private bool ExportItemMetadata(string sItemUrl, string sListUrl, bool bFolder, double lfileSize, object gItemId, string gContentId)
        {
            bool blnReturn = false;
            // The list starts empty, so on the paths that call ExportListItem once the per-view
            // loop below is skipped.
            System.Collections.Generic.List<RemoteSiteModel.ListViewInfo> SPDFolderListofListCol = new System.Collections.Generic.List<RemoteSiteModel.ListViewInfo>();
            try
            {

                // Depending on the view options, metadata is either exported once through ExportListItem,
                // or once per column set returned by px.
                if (!hw.ViewOptions.IsViewOnly)
                {
                    // Four paths in total. Not view-only with type View uses px with
                    // ViewColumnOptionType, and not view-only otherwise exports once. View-only
                    // and not schema-only uses px with ViewOptionType, and view-only schema-only
                    // exports once.
                    if (hw.Metadata.MetadataType == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.View)
                    {
                        SPDFolderListofListCol = this.px(hw.ViewOptions.ViewColumnOptionType);
                    }
                    else
                    {
                        blnReturn = this.ExportListItem(sItemUrl, sListUrl, bFolder, lfileSize, gItemId, null, new ah(gContentId));
                    }
                }
                else if (hw.ViewOptions.IsViewOnly && hw.ViewOptions.ViewOptionType != Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataViewColumnType.ExportSchemaOnly)
                {
                    SPDFolderListofListCol = this.px(hw.ViewOptions.ViewOptionType);
                }
                else
                {
                    blnReturn = this.ExportListItem(sItemUrl, sListUrl, bFolder, lfileSize, gItemId, null, new ah(gContentId));
                }
                // A null list from px throws NullReferenceException here, which is caught, and
                // false is returned. An empty list exports nothing and also returns false.
                if (SPDFolderListofListCol.Count > 0)
                {
                    int viewNumber = 0;
                    foreach (RemoteSiteModel.ListViewInfo columns in SPDFolderListofListCol)
                    {
                        // Before each view, XewKZ is reset and the writer is closed and cleared,
                        // so ExportListItem opens a fresh writer for that view.
                        XewKZ = 0;
                        if (MetadataFileWriter != null)
                        {
                            MetadataFileWriter.Close();
                            MetadataFileWriter = null;
                        }

                        // viewNumber is incremented before use, so the first view is numbered 1.
                        // blnReturn holds only the last view's result: views returning true,
                        // false, true give true.
                        blnReturn = this.ExportListItem(sItemUrl, sListUrl, bFolder, lfileSize, gItemId, columns, new ah(++viewNumber, gContentId));

                        // Closing and nulling the writer after each view means the next view, or
                        // the next item, starts with a new writer from WriteItemXml.
                        if (MetadataFileWriter != null)
                        {
                            MetadataFileWriter.Close();
                            MetadataFileWriter = null;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                 LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.asz(), ex.Message);
            }
            // After a caught exception this still returns blnReturn, which may hold an earlier
            // view's result.
            return blnReturn;
        }
	}
}
