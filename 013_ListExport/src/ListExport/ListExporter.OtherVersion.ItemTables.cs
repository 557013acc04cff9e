/*
 * Writes one item's metadata row through metadataWriter, and keeps in-memory DataTables of files,
 * folders, items and a summary, two of which are later written out as delimited text reports.
 * WriteItemExport fills fixed columns first. When the writer reports success, it removes excluded
 * names from ColumnList, writes one value per remaining name and then calls SaveMetadata. The item
 * table is keyed on the pair (bel, ask). AddOrUpdateItem and AddOrUpdateItemCounts insert rows
 * from the current* fields shared across the class, and on repeat calls UpdateItemRow and
 * AccumulateParentTotals change stored totals and carry them up through ancestor rows found by
 * shortening key and path. The Create*Table methods must run first, since every Rows.Find relies
 * on the primary keys they set, and most methods log their own exceptions through ExportLogger
 * instead of throwing.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using Pelvera.SPListX.Exporting.Model;

namespace ListExport
{
    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        /// <summary>
        /// Writes one metadata row for entry. properties supplies the permission lookup value and
        /// the item name; values supplies the key column and every user-defined column. Everything
        /// after the first null check sits in one try block, so any exception ends the row at that
        /// point and is logged, and SaveMetadata is not reached.
        /// </summary>
        private void WriteItemExport(RemoteSiteModel.DocumentEntry entry,
            System.Collections.Hashtable properties, string itemUrl, string fileLocation, Guid listId,
            System.Collections.Generic.Dictionary<string, string> values)
        {
            // When no writer exists yet, WriteItemMetadata is called first with the list id, URL,
            // output separator and prefix; every later step in this method goes through
            // metadataWriter.
            if (metadataWriter is null)
            {
                WriteItemMetadata(entry, listId, itemUrl, OutputSeparator, OutputPrefix);
            }
            try
            {
                // All three conditions must hold: the two permission options and a true result
                // from ExportLicense.__n3bb7b983834f2523ff7a01f9(). properties must then hold a
                // non-null value under abl(), since ToString is called on it directly and a null
                // ends the row in the catch.
                if (ExportSettings.PermissionOptions.ExportPermission &&
                    ExportSettings.PermissionOptions.ExportItemPermissions && ExportLicense.__n3bb7b983834f2523ff7a01f9())
                {
                    // Permission columns are written here explicitly and then removed from ColumnList.
                    // That keeps the column loop further down from writing them a second time with
                    // values from the values dictionary.
                    metadataWriter.SetValue(permissionsColumn, GetItemPermissions(entry, properties[a.ExportStrings.abl()].ToString()));
                    metadataWriter.ColumnList.Remove(a.ExportStrings.bfr());
                    // The inherited column is only touched when that option is on. Otherwise its
                    // name stays in ColumnList and the generic loop fills it.
                    if (ExportSettings.PermissionOptions.CreateInheritedColumn)
                    {
                        metadataWriter.ColumnList.Remove(a.ExportStrings.bfs());
                        // itemUniqueRoleAssignment is class state set outside this method; it
                        // decides which of the two fixed texts, bft() or bfu(), goes into the
                        // inherited column.
                        if (itemUniqueRoleAssignment)
                        {
                            metadataWriter.SetValue(inheritedColumn, a.ExportStrings.bft());
                        }
                        else
                        {
                            metadataWriter.SetValue(inheritedColumn, a.ExportStrings.bfu());
                        }

                    }
                }

                // The same entry method decides two things here: IsList is false only when it
                // returns 1, and the file location column below is written only in that case as
                // well.
                if (entry.__n44743630dc4ac83e8f128480() ==
                    1)
                {
                    metadataWriter.IsList = false;
                }
                else
                {
                    metadataWriter.IsList = true;
                }

                // itemUrl is written in full here, before the next steps cut it down for the
                // parent column.
                metadataWriter.SetValue(itemUrlColumn, itemUrl);
                // The physical-file option and an entry value of 1 are both needed; otherwise
                // fileLocationColumn stays unset, while trimmedLocationColumn below still receives
                // fileLocation.
                if (ExportSettings.FileOptions.ExportPhysicalFile &&
                    entry.__n44743630dc4ac83e8f128480() == 1)
                {
                    metadataWriter.SetValue(fileLocationColumn, fileLocation);
                }

                // Everything from the last occurrence of ј() onward is dropped. If ј() is absent,
                // LastIndexOf returns -1 and Remove throws ArgumentOutOfRangeException, so the
                // catch logs it and the rest of the row is not written.
                itemUrl = itemUrl.Remove(itemUrl.LastIndexOf(a.ExportStrings.ј()));
                metadataWriter.SetValue(parentUrlColumn, itemUrl);
                // The name comes from bfv() whenever properties has that key, even if the value
                // there is null, in which case an empty string is written; Ф() is read only when
                // bfv() is absent as a key.
                if (properties.Contains(a.ExportStrings.bfv()))
                {
                    metadataWriter.SetValue(nameColumn,
                        properties[a.ExportStrings.bfv()] == null
                            ? ""
                            : properties[a.ExportStrings.bfv()]
                            .ToString());
                }
                else
                {
                    metadataWriter.SetValue(nameColumn, properties[a.ExportStrings.Ф()] == null ? "" : properties[a.ExportStrings.Ф()].ToString());
                }

                // TrimEnd drops every trailing semicolon, so "a;b;;" becomes "a;b"; semicolons
                // inside the text stay.
                metadataWriter.SetValue(trimmedLocationColumn, fileLocation.TrimEnd(';'));
                // Everything from the excluded columns to the final SaveMetadata call runs only when
                // IsSuccessful is true. Otherwise only the fixed columns above are written.
                if (metadataWriter.IsSuccessful ==
                    true)
                {
                    // Excluded names are removed from ColumnList before the loop over ColumnList further
                    // down. Removing them during that loop would change the collection while it is
                    // being enumerated.
                    foreach (string excludedColumn in metadataWriter.bws)
                    {
                        if (metadataWriter.ColumnList.Contains(excludedColumn))
                        {
                            metadataWriter.ColumnList.Remove(
                                excludedColumn);
                        }
                    }

                    // values must contain bxl(). A missing key throws KeyNotFoundException before
                    // any user column is written, and the catch logs it.
                    metadataWriter.SetValue(keyColumn, values[a.ExportStrings.bxl()]);
                    // The four fields below are filled only for list metadata with all
                    // user-defined columns. Each starts as agf(), the same text the column loop
                    // writes for absent names, and keeps it when values lacks its key.
                    if (ExportSettings.Metadata.MetadataType ==
                        Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.List &&
                        ExportSettings.Metadata.ExportMetadataColumns ==
                        Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions
                        .ExportAllUserDefined)
                    {
                        string firstDate = a.ExportStrings.agf();
                        string secondDate =
                            a.ExportStrings.agf();
                        string firstUser =
                            a.ExportStrings.agf();
                        string secondUser = a.ExportStrings.agf();
                        // Each of the four lookups follows one pattern. When any custom formats
                        // exist, FindCustomFormat is asked with a type name and the column key;
                        // otherwise FindMetadataFormat is asked with a type name alone. The date
                        // pair uses µ() or aic(), and the user pair uses abx() or aie().
                        if (Enumerable.Contains(values.Keys,
                            a.ExportStrings.ajk()) == true)
                        {
                            Pelvera.SPListX.Exporting.Model.MetadataFormats secondDateFormat;
                            if (ExportSettings.Metadata.MetadataCustomFormats.Count >
                                0)
                            {
                                secondDateFormat =
                                    FindCustomFormat(a.ExportStrings.µ(), a.ExportStrings.ajk());
                            }
                            else
                            {
                                secondDateFormat = FindMetadataFormat(a.ExportStrings.aic());
                            }

                            // With no format found, the raw value from values is kept. A found
                            // format is applied through FormatDateValue, whose result is used as
                            // returned.
                            if (secondDateFormat is not null)
                            {
                                secondDate = FormatDateValue(
                                    secondDateFormat.customFormat, values[
                                        a.ExportStrings
                                            .ajk()]);
                            }
                            else
                            {
                                secondDate =
                                    values[
                                        a.ExportStrings
                                            .ajk()];
                            }
                        }

                        if (Enumerable.Contains(values.Keys,
                            a.ExportStrings.ajd()) == true)
                        {
                            Pelvera.SPListX.Exporting.Model.MetadataFormats secondUserFormat;
                            if (ExportSettings.Metadata.MetadataCustomFormats.Count >
                                0)
                            {
                                secondUserFormat =
                                    FindCustomFormat(a.ExportStrings.abx(), a.ExportStrings.ajd());
                            }
                            else
                            {
                                secondUserFormat = FindMetadataFormat(a.ExportStrings.aie());
                            }

                            if (secondUserFormat is not null)
                            {
                                // ResolveDirectoryTokens may return null; the check below then
                                // falls back to the raw value from values.
                                secondUser = ResolveDirectoryTokens(
                                    secondUserFormat.customFormat, values[
                                        a.ExportStrings
                                            .ajd()]);
                                if (secondUser is null)
                                {
                                    secondUser = values[
                                        a.ExportStrings.ajd()];
                                }
                            }
                            else
                            {
                                secondUser =
                                    values[
                                        a.ExportStrings
                                            .ajd()];
                            }
                        }

                        // firstDate and firstUser repeat the steps used for secondDate and
                        // secondUser, under the keys ajj() and ajc().
                        if (Enumerable.Contains(values.Keys, a.ExportStrings.ajj()) ==
                            true)
                        {
                            Pelvera.SPListX.Exporting.Model.MetadataFormats firstDateFormat;
                            if (ExportSettings.Metadata.MetadataCustomFormats.Count >
                                0)
                            {
                                firstDateFormat = FindCustomFormat(a.ExportStrings.µ(), a.ExportStrings.ajj());
                            }
                            else
                            {
                                firstDateFormat = FindMetadataFormat(a.ExportStrings.aic());
                            }

                            if (firstDateFormat is not null)
                            {
                                firstDate = FormatDateValue(
                                    firstDateFormat.customFormat, values[
                                        a.ExportStrings
                                            .ajj()]);
                            }
                            else
                            {
                                firstDate = values[
                                    a.ExportStrings
                                        .ajj()];
                            }
                        }

                        if (Enumerable.Contains(values.Keys,
                            a.ExportStrings.ajc()) == true)
                        {
                            Pelvera.SPListX.Exporting.Model.MetadataFormats firstUserFormat;
                            if (ExportSettings.Metadata.MetadataCustomFormats.Count >
                                0)
                            {
                                firstUserFormat =
                                    FindCustomFormat(a.ExportStrings.abx(), a.ExportStrings.ajc());
                            }
                            else
                            {
                                firstUserFormat = FindMetadataFormat(a.ExportStrings.aie());
                            }

                            if (firstUserFormat is not null)
                            {
                                firstUser = ResolveDirectoryTokens(
                                    firstUserFormat.customFormat, values[
                                        a.ExportStrings
                                            .ajc()]);
                                if (firstUser is null)
                                {
                                    firstUser = values[
                                        a.ExportStrings.ajc()];
                                }
                            }
                            else
                            {
                                firstUser =
                                    values[
                                        a.ExportStrings
                                            .ajc()];
                            }
                        }

                        // These four SetValue calls run even when none of the keys are present, in
                        // which case all four columns hold agf().
                        metadataWriter.SetValue(firstDateColumn, firstDate);
                        metadataWriter.SetValue(secondDateColumn, secondDate);
                        metadataWriter.SetValue(firstUserColumn, firstUser);
                        metadataWriter.SetValue(secondUserColumn, secondUser);
                    }

                    // The second argument is true exactly when physical files are not exported.
                    string configValue = ExportConfig.__n44743630dc4ac83e8f128480().ToString();
                    metadataWriter.UpdateStartTag(
                        configValue,
                        ExportSettings.FileOptions.ExportPhysicalFile == false);
                    // ColumnList sets the column order of the row: one value is written per remaining
                    // name, in order. Names that are missing from values still get the default
                    // text, so the count of written values always equals the count of names.
                    foreach (string columnName in metadataWriter.ColumnList)
                    {
                        // Presence is checked through values.Keys, so the dictionary's own key
                        // comparer decides which names count as present. The branch tests below,
                        // by contrast, compare names ignoring case under the invariant culture.
                        if (Enumerable.Contains(values.Keys, columnName))
                        {
                            Pelvera.SPListX.Exporting.Model.MetadataFormats columnFormat;
                            System.Collections.Generic.List<Pelvera.SPListX.Exporting.Model.MetadataFormats> customFormats =
                                                ExportSettings.Metadata.MetadataCustomFormats;
                            // Only ajc() and ajj() are formatted inside this loop, with the same
                            // format lookups as the block above: abx() or aie() for ajc(), and µ()
                            // or aic() for ajj().
                            if (columnName.Equals(a.ExportStrings.ajc(),StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (customFormats.Count > 0)
                                {
                                    columnFormat = FindCustomFormat(a.ExportStrings.abx(), a.ExportStrings.ajc());
                                }
                                else
                                {
                                    columnFormat = FindMetadataFormat(a.ExportStrings.aie());
                                }

                                if (columnFormat is not null)
                                {
                                    string resolvedValue = ResolveDirectoryTokens(
                                        columnFormat.customFormat, values[columnName]);
                                    if (resolvedValue is null)
                                    {
                                        resolvedValue = values[columnName];
                                    }

                                    // The resolved text goes out here, or the raw value when
                                    // resolving gave null. Every ButXn call in this loop passes
                                    // false as its second argument.
                                    metadataWriter.ButXn(resolvedValue, false);
                                }
                                else
                                {
                                    metadataWriter.ButXn(
                                        values[columnName],
                                        false);
                                }
                            }
                            else if (columnName.Equals(a.ExportStrings.ajj(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (customFormats.Count > 0)
                                {
                                    columnFormat = FindCustomFormat(a.ExportStrings.µ(), a.ExportStrings.ajj());
                                }
                                else
                                {
                                    columnFormat = FindMetadataFormat(a.ExportStrings.aic());
                                }

                                if (columnFormat is not null)
                                {
                                    // The FormatDateValue result is passed on unchanged.
                                    metadataWriter.ButXn(
                                        FormatDateValue(
                                            columnFormat.customFormat, values[
                                                columnName]),
                                        false);
                                }
                                else
                                {
                                    metadataWriter.ButXn(
                                        values[columnName],
                                        false);
                                }
                            }
                            else
                            {
                                // Every other present name is written raw. This includes ajd() and
                                // ajk(), which are formatted only in the list block above.
                                metadataWriter.ButXn(values[columnName], false);
                            }
                        }
                        else
                        {
                            metadataWriter.ButXn(
                                a.ExportStrings.agf(),
                                false);
                        }
                    }

                    // SaveMetadata runs only after every remaining ColumnList name has produced a
                    // value; an exception inside the loop skips it.
                    metadataWriter.SaveMetadata();
                }
            }
            catch (Exception ex)
            {
                // Only ex.Message is logged and the method then returns normally, so a caller sees
                // no difference between a failed row and a written one.
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.bfw(), a.ExportStrings.bfx(),
                    ex.Message);
            }
        }

        /// <summary>
        /// Builds the file table with four string columns keyed on bel(). The primary key is what
        /// lets SetFileRecord look a row up with Rows.Find on one value; without it, Find throws
        /// MissingPrimaryKeyException.
        /// </summary>
        private void CreateFileTable()
        {
            try
            {
                // Assigning a new DataTable discards any earlier rows, including rows
                // LoadFileTable read in, so this has to run before LoadFileTable.
                fileDataTable = new DataTable();
                fileDataTable.Columns.Add(new DataColumn(a.ExportStrings.bel(), typeof(string)));
                fileDataTable.Columns.Add(new DataColumn(a.ExportStrings.bez(), typeof(string)));
                fileDataTable.Columns.Add(new DataColumn(a.ExportStrings.bfa(), typeof(string)));
                fileDataTable.Columns.Add(new DataColumn(a.ExportStrings.avi(), typeof(string)));
                fileDataTable.PrimaryKey = new DataColumn[] { fileDataTable.Columns[a.ExportStrings.bel()] };
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bfq(), ex.Message);
            }

        }
        /// <summary>
        /// Builds the folder table with four string columns keyed on bec(). LoadFolderTable fills
        /// this table; filling a null table throws, and LoadFolderTable logs that and returns
        /// false.
        /// </summary>
        private void CreateFolderTable()
        {
            try
            {
                folderDataTable = new DataTable();
                folderDataTable.Columns.Add(new DataColumn(a.ExportStrings.bec(), typeof(string)));
                folderDataTable.Columns.Add(new DataColumn(a.ExportStrings.bed(), typeof(string)));
                folderDataTable.Columns.Add(new DataColumn(a.ExportStrings.bez(), typeof(string)));
                folderDataTable.Columns.Add(new DataColumn(a.ExportStrings.bfa(), typeof(string)));
                folderDataTable.PrimaryKey = new DataColumn[] { folderDataTable.Columns[a.ExportStrings.bec()] };
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bfp(), ex.Message);
            }
        }

        /// <summary>
        /// Builds the item table shared by the AddOrUpdate, Update, Remove and Accumulate methods
        /// and by WriteItemReport. It has 26 columns: asi, bem, ben and atz hold int; beo, ass,
        /// bep, beq and avk hold double; the rest hold string. A new table each call drops rows
        /// from any earlier run.
        /// </summary>
        private void CreateItemTable()
        {
            try
            {
                itemDataTable = new DataTable();
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.ave(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.asi(), typeof(int)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.bel(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.avh(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.bem(), typeof(int)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.ben(), typeof(int)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.beo(), typeof(double)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.ass(), typeof(double)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.bep(), typeof(double)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.beq(), typeof(double)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.avi(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.avk(), typeof(double)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.ask(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.ber(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.bes(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.atb(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.bet(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.avl(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.atz(), typeof(int)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.ajq(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.beu(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.bev(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.ate(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.bew(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.abl(), typeof(string)));
                itemDataTable.Columns.Add(new DataColumn(a.ExportStrings.bfn(), typeof(string)));
                // The key is the pair (bel, ask) in that order, so every Find in this class passes
                // new string[] { key, path } with the key first. Two rows may share a bel value if
                // their ask differs. Adding a second row with the same pair throws
                // ConstraintException, which is why each insert is preceded by a Find.
                itemDataTable.PrimaryKey = new DataColumn[] { itemDataTable.Columns[a.ExportStrings.bel()], itemDataTable.Columns[a.ExportStrings.ask()] };
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bfo(), ex.Message);
            }
        }
        /// <summary>
        /// Adds or refreshes the file row for fileKey. A new row gets all four columns; an existing
        /// row keeps its key and has the other three overwritten. The timestamp is converted with
        /// ToUniversalTime, which shifts Local or Unspecified values as local time and leaves Utc
        /// values alone, then formatted with ahw(). workingRow is a class field, so it still refers
        /// to the last row touched here after the method returns.
        /// </summary>
        public void SetFileRecord(string fileKey, DateTime timestamp, string state, string itemType)
        {
            DataRow existingRow = null;
            try
            {
                // With no table built, fileDataTable is null here, and the NullReferenceException
                // is logged by the catch.
                existingRow = fileDataTable.Rows.Find(fileKey);
                if (existingRow is null)
                {
                    workingRow = fileDataTable.NewRow();
                    workingRow[a.ExportStrings.bel()] = fileKey;
                    workingRow[a.ExportStrings.bez()] = timestamp.ToUniversalTime().ToString(a.ExportStrings.ahw());
                    workingRow[a.ExportStrings.bfa()] = state;
                    // itemType.ToString() throws on null. For a new row that happens before
                    // Rows.Add, so no row is added and the catch logs the exception.
                    workingRow[a.ExportStrings.avi()] = itemType.ToString();
                    fileDataTable.Rows.Add(workingRow);
                    // AcceptChanges after each edit leaves every row Unchanged, so the table never
                    // carries pending edits between calls.
                    fileDataTable.AcceptChanges();
                }
                else
                {
                    workingRow = existingRow;
                    workingRow[a.ExportStrings.bez()] = timestamp.ToUniversalTime().ToString(a.ExportStrings.ahw());
                    workingRow[a.ExportStrings.bfa()] = state;
                    workingRow[a.ExportStrings.avi()] = itemType.ToString();
                    fileDataTable.AcceptChanges();
                }
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bfm(), ex.Message);
            }
        }

        /// <summary>
        /// Looks up the item row for key under at most two shorter paths: first without the last
        /// ι()-led part of path, then without the last two such parts. It returns the first hit or
        /// null, and the key itself is never shortened. For a path A+ι()+B+ι()+C, the tries use
        /// A+ι()+B and then A. When path has too few ι() occurrences, LastIndexOf returns -1 and
        /// Substring throws, so the method logs and returns null.
        /// </summary>
        private DataRow FindParentItemRow(string key, string path)
        {
            DataRow row = null;
            try
            {
                int index = path.LastIndexOf(a.ExportStrings.ι());
                path = path.Substring(0, index);
                row = itemDataTable.Rows.Find(new string[] { key, path });
                if (row is null)
                {
                    index = path.LastIndexOf(a.ExportStrings.ι());
                    path = path.Substring(0, index);
                    row = itemDataTable.Rows.Find(new string[] { key, path });
                }
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bfl(), ex.Message);
            }

            return row;
        }

        /// <summary>
        /// Overwrites, rather than adds to, the four count and size columns of the row for (key,
        /// path). When no exact row exists, it uses the row FindParentItemRow returns instead. The
        /// totals are then added to ancestor rows through AccumulateParentTotals. When neither
        /// lookup finds a row, nothing changes and no totals move up.
        /// </summary>
        public void UpdateItemRow(string key, string path, double ownCount, double ownSize, double totalCount, double totalSize)
        {
            DataRow row = null;
            try
            {
                row = itemDataTable.Rows.Find(new string[] { key, path });
                if (row is null)
                {
                    row = FindParentItemRow(key, path);
                }

                if (row is not null)
                {
                    workingRow = row;
                    workingRow[a.ExportStrings.bel()] = key;
                    // currentListIndex, Culture and TimeZoneId are read from class state at call
                    // time, so the row takes the current values, not those it was created with.
                    workingRow[a.ExportStrings.asi()] = currentListIndex;
                    workingRow[a.ExportStrings.beo()] = ownCount;
                    workingRow[a.ExportStrings.ass()] = ownSize;
                    workingRow[a.ExportStrings.bep()] = totalCount;
                    workingRow[a.ExportStrings.beq()] = totalSize;
                    workingRow[a.ExportStrings.ate()] = Culture;
                    workingRow[a.ExportStrings.bew()] = TimeZoneId;
                    itemDataTable.AcceptChanges();
                    // The key is cut to its parent form only when the export is not view-only (or
                    // uses WithAllItems) and the metadata type is not View. In every other case
                    // the ancestor walk looks rows up with the unchanged key.
                    int index = 0;
                    if (!ExportSettings.ViewOptions.IsViewOnly || ExportSettings.ViewOptions.ViewOptionType == ViewOptions.ViewOptionsType
                        .WithAllItems)
                    {
                        if (ExportSettings.Metadata.MetadataType !=
                            Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.View)
                        {
                            // TrimEnd removes trailing slashes, and the key is then kept up to and
                            // including its last ј(). If that occurrence is at index 12 of the
                            // trimmed key, the key becomes its first 13 characters. When ј() is
                            // absent, index is -1 and the key becomes the empty string.
                            key = key.TrimEnd('/');
                            index = key.LastIndexOf(a.ExportStrings.ј());
                            key = key.Substring(0, index + 1);
                        }
                    }

                    // The ancestor walk starts one ι() level above path. If path has no ι(),
                    // Substring throws and the catch logs it, after the row above has already been
                    // saved.
                    index = path.LastIndexOf(a.ExportStrings.ι());
                    path = path.Substring(0, index);
                    AccumulateParentTotals(key, path, totalCount, totalSize);
                }
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bfk(), ex.Message);
            }
        }

        /// <summary>
        /// Inserts a new item row built from the class's current* fields when (key, path) is not
        /// present, and hands the call to UpdateItemRow when it is. On insert, ownCount and ownSize
        /// are stored, while bep and beq come from currentFileSize and the parsed
        /// currentFileSizeText instead of the total arguments. The file and folder counters start
        /// at 0.
        /// </summary>
        public void AddOrUpdateItem(string key, string path, double ownCount, double ownSize, double totalCount, double totalSize)
        {
            DataRow row = null;
            try
            {
                row = itemDataTable.Rows.Find(new string[] { key, path });
                if (row is null)
                {
                    // itemCount is raised only on this insert branch and in AddOrUpdateItemCounts;
                    // the update branch leaves it unchanged.
                    itemCount++;
                    newItemRow = itemDataTable.NewRow();
                    newItemRow[a.ExportStrings.ave()] = currentSiteName;
                    newItemRow[a.ExportStrings.asi()] = currentListIndex;
                    newItemRow[a.ExportStrings.bel()] = key;
                    newItemRow[a.ExportStrings.avh()] = currentListTitle;
                    newItemRow[a.ExportStrings.beo()] = ownCount;
                    newItemRow[a.ExportStrings.ass()] = ownSize;
                    newItemRow[a.ExportStrings.ate()] = Culture;
                    newItemRow[a.ExportStrings.bew()] = TimeZoneId;
                    // The path column takes currentItemPath, not path, so a later Find with (key,
                    // path) reaches this row only when the two were equal at insert time.
                    newItemRow[a.ExportStrings.ask()] = currentItemPath;
                    newItemRow[a.ExportStrings.bem()] = 0;
                    newItemRow[a.ExportStrings.ben()] = 0;
                    newItemRow[a.ExportStrings.bep()] = currentFileSize;
                    newItemRow[a.ExportStrings.beq()] = string.IsNullOrEmpty(currentFileSizeText) ? 0.0d : Convert.ToDouble(currentFileSizeText);
                    newItemRow[a.ExportStrings.avi()] = currentItemType;
                    newItemRow[a.ExportStrings.avk()] = currentVersion;
                    newItemRow[a.ExportStrings.ber()] = currentFileSizeText;
                    newItemRow[a.ExportStrings.bes()] = currentVersion;
                    // The display name is currentItemName alone when there is no parent name;
                    // otherwise it is the parent name, aev() and the item name joined in that
                    // order.
                    newItemRow[a.ExportStrings.atb()] = string.IsNullOrEmpty(currentParentName) ? currentItemName : currentParentName + a.ExportStrings.aev() + currentItemName;
                    newItemRow[a.ExportStrings.bet()] = currentItemTitle;
                    newItemRow[a.ExportStrings.avl()] = currentStatus;
                    newItemRow[a.ExportStrings.atz()] = currentItemKind;
                    newItemRow[a.ExportStrings.ajq()] = currentMessage;
                    newItemRow[a.ExportStrings.beu()] = ViewName;
                    newItemRow[a.ExportStrings.abl()] = currentItemId;
                    // bev is set only when ViewName is non-empty and otherwise stays DBNull. For a
                    // non-zero item kind or a folder export, it takes ViewName up to its last
                    // backslash, so Site\Docs\All becomes Site\Docs. A ViewName without a
                    // backslash makes Substring(0, -1) throw; the catch logs it and no row is
                    // added.
                    if (!string.IsNullOrEmpty(ViewName))
                    {
                        if (currentItemKind != 0 || isFolderExport)
                        {
                            newItemRow[a.ExportStrings.bev()] = ViewName.Substring(0, ViewName.LastIndexOf('\\'));
                        }
                        else
                        {
                            newItemRow[a.ExportStrings.bev()] = ViewName;
                        }
                    }

                    itemDataTable.Rows.Add(newItemRow);
                    itemDataTable.AcceptChanges();
                }
                else
                {
                    // The totals are replaced only when both are exactly 1.0, using
                    // currentFileSize and the parsed currentFileSizeText; any other pair reaches
                    // UpdateItemRow unchanged. For example, (1.0, 1.0) with currentFileSize 4 and
                    // currentFileSizeText "2048" becomes (4, 2048).
                    if (totalCount == 1.0d && totalSize == 1.0d)
                    {
                        totalCount = currentFileSize;
                        totalSize = string.IsNullOrEmpty(currentFileSizeText) ? 0.0d : Convert.ToDouble(currentFileSizeText);
                    }

                    UpdateItemRow(key, path, ownCount, ownSize, totalCount, totalSize);
                }
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bfj(), ex.Message);
            }
        }

        /// <summary>
        /// Keeps file and folder counts per (key, path) row. A new row is built from the current*
        /// fields, with path as its path column and the given totals in bep and beq; its own
        /// counts, sizes and both counters start at 0. An existing row gets fileCount and
        /// folderCount added to its stored bem and ben values and takes the current status.
        /// </summary>
        private void AddOrUpdateItemCounts(string key, string path, int fileCount, int folderCount, double totalCount, double totalSize)
        {
            DataRow existingRow = null;
            DataRow newRow = null;
            try
            {
                existingRow = itemDataTable.Rows.Find(new string[] { key, path });
                if (existingRow is null)
                {
                    itemCount++;
                    newRow = itemDataTable.NewRow();
                    newRow[a.ExportStrings.ave()] = currentSiteName;
                    newRow[a.ExportStrings.asi()] = currentListIndex;
                    newRow[a.ExportStrings.bel()] = key;
                    newRow[a.ExportStrings.avh()] = currentListTitle;
                    newRow[a.ExportStrings.beo()] = 0;
                    newRow[a.ExportStrings.ass()] = 0;
                    newRow[a.ExportStrings.bem()] = 0;
                    newRow[a.ExportStrings.ben()] = 0;
                    newRow[a.ExportStrings.bep()] = totalCount;
                    newRow[a.ExportStrings.beq()] = totalSize;
                    newRow[a.ExportStrings.ask()] = path;
                    newRow[a.ExportStrings.avi()] = currentItemType;
                    newRow[a.ExportStrings.avk()] = currentVersion;
                    newRow[a.ExportStrings.ber()] = currentFileSizeText;
                    newRow[a.ExportStrings.bes()] = currentVersion;
                    newRow[a.ExportStrings.atb()] = string.IsNullOrEmpty(currentParentName) ? currentItemName : currentParentName + a.ExportStrings.aev() + currentItemName;
                    newRow[a.ExportStrings.bet()] = currentItemTitle;

                    newRow[a.ExportStrings.avl()] = currentStatus;
                    newRow[a.ExportStrings.atz()] = currentItemKind;
                    newRow[a.ExportStrings.ajq()] = currentMessage;
                    newRow[a.ExportStrings.beu()] = ViewName;
                    newRow[a.ExportStrings.bew()] = TimeZoneId;
                    newRow[a.ExportStrings.abl()] = currentItemId;
                    if (!string.IsNullOrEmpty(ViewName))
                    {
                        if (currentItemKind != 0 || isFolderExport)
                        {
                            newRow[a.ExportStrings.bev()] = ViewName.Substring(0, ViewName.LastIndexOf('\\'));
                        }
                        else
                        {
                            newRow[a.ExportStrings.bev()] = ViewName;
                        }
                    }

                    // currentMessage is cleared once it has been copied into the new row, so a
                    // following insert here or in AddOrUpdateItem reads an empty message unless it
                    // is set again.
                    currentMessage = "";
                    itemDataTable.Rows.Add(newRow);
                    itemDataTable.AcceptChanges();
                }
                else
                {
                    object storedFileCount = existingRow[a.ExportStrings.bem()];
                    object storedFolderCount = existingRow[a.ExportStrings.ben()];
                    if (storedFileCount is not null && storedFileCount.Equals(DBNull.Value) == false)
                    {
                        storedFileCount = Convert.ToInt32(storedFileCount);
                    }

                    if (storedFolderCount is not null && storedFolderCount.Equals(DBNull.Value) == false)
                    {
                        storedFolderCount = Convert.ToInt32(storedFolderCount);
                    }

                    existingRow[a.ExportStrings.bel()] = key;
                    // Stored counts are converted to int before adding, so a row storing 3 files
                    // updated with fileCount 2 ends at 5; the folder count works the same way.
                    existingRow[a.ExportStrings.bem()] = fileCount + Convert.ToInt32(storedFileCount);
                    existingRow[a.ExportStrings.ben()] = folderCount + Convert.ToInt32(storedFolderCount);
                    existingRow[a.ExportStrings.avl()] = currentStatus;
                    itemDataTable.AcceptChanges();
                }
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bfi(), ex.Message);
            }
        }

        /// <summary>
        /// Strips every trailing slash from key before the count update, so a folder key given as
        /// a/b/ or a/b// lands on the same row as a/b when the path is the same.
        /// </summary>
        private void AddItemCountsForFolder(string key, string path, int fileCount, int folderCount, double totalCount, double totalSize)
        {
            AddOrUpdateItemCounts(key.TrimEnd('/'), path, fileCount, folderCount, totalCount, totalSize);
        }

        /// <summary>
        /// Removes the row for key under currentItemPath, not a path argument. Returns true only
        /// when a row was found and removed; a miss or an exception gives false, and the exception
        /// is logged.
        /// </summary>
        private bool RemoveItemRow(string key)
        {
            bool removed = false;
            try
            {
                DataRow row = null;
                row = itemDataTable.Rows.Find(new string[] { key, currentItemPath });
                if (row is not null)
                {
                    itemDataTable.Rows.Remove(row);
                    itemDataTable.AcceptChanges();
                    removed = true;
                }
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bfh(), ex.Message);
            }

            return removed;
        }
        /// <summary>
        /// Adds totalCount and totalSize to the row at (key, path), then repeats one level up. For
        /// the next level, key is cut after its last ј() once trailing slashes are removed, and
        /// path is cut before its last ι(). Every level gains the same increments: a row storing 10
        /// in bep with totalCount 3 ends at 13, and its parent row, when found, also gains 3. The
        /// walk stops at the first level with no row, or when a cut throws on a missing ι(), which
        /// is logged. Since path gets shorter at each level, the recursion ends.
        /// </summary>
        private void AccumulateParentTotals(string key, string path, double totalCount, double totalSize)
        {
            try
            {
                DataRow row = null;
                bool found = false;
                row = itemDataTable.Rows.Find(new string[] { key, path });
                if (row is not null)
                {
                    object storedCount = row[a.ExportStrings.bep()];
                    object storedSize = row[a.ExportStrings.beq()];
                    if (storedCount is not null && storedCount.Equals(DBNull.Value) == false)
                    {
                        storedCount = Convert.ToDouble(storedCount);
                    }

                    if (storedSize is not null && storedSize.Equals(DBNull.Value) == false)
                    {
                        storedSize = Convert.ToDouble(storedSize);
                    }

                    row[a.ExportStrings.bel()] = key;
                    row[a.ExportStrings.asi()] = currentListIndex;
                    row[a.ExportStrings.bep()] = totalCount + Convert.ToDouble(storedCount);
                    row[a.ExportStrings.beq()] = totalSize + Convert.ToDouble(storedSize);
                    itemDataTable.AcceptChanges();
                    found = true;
                }

                if (found)
                {
                    found = false;
                    key = key.TrimEnd('/');
                    int index = key.LastIndexOf(a.ExportStrings.ј());
                    key = key.Substring(0, index + 1);
                    index = path.LastIndexOf(a.ExportStrings.ι());
                    path = path.Substring(0, index);
                    AccumulateParentTotals(key, path, totalCount, totalSize);
                }
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bfg(), ex.Message);
            }
        }

        /// <summary>
        /// Returns true only when tableName contains none of the five characters [, ], `, " and ;.
        /// Both load methods insert the name into query text through string.Format and refuse any
        /// name that fails this test.
        /// </summary>
        private static bool IsSafeTableName(string tableName)
        {
            return tableName.IndexOfAny(new char[] { '[', ']', '`', '"', ';' }) < 0;
        }

        /// <summary>
        /// Fills the existing file table from a data source. The connection string joins bfd(),
        /// dataFolderPath, ayo() and bfc(); filePath contributes only the table name, taken after
        /// its last ι(), or the whole string when ι() is absent. Returns true only when Fill
        /// succeeds. A false from FileHelper.vk, a refused name or any exception gives false.
        /// Because the table has a primary key, incoming rows whose key is already present update
        /// those rows instead of being added a second time.
        /// </summary>
        private bool LoadFileTable(string filePath)
        {
            string tableName;
            System.Data.OleDb.OleDbDataAdapter adapter = null;
            // If vk returns false, the method returns before any connection string is built or any
            // connection is attempted.
            if (a.FileHelper.vk(filePath) == false)
            {
                return false;
            }

            string extendedProperties = a.ExportStrings.bfc();
            string connectionString = a.ExportStrings.bfd() + dataFolderPath + a.ExportStrings.ayo() + extendedProperties;
            tableName = filePath.Substring(filePath.LastIndexOf(a.ExportStrings.ι()) + 1);
            if (!IsSafeTableName(tableName))
            {
                return false;
            }
            try
            {
                // The finally block disposes the adapter after the return value is set, so a
                // successful Fill still returns true.
                adapter = new System.Data.OleDb.OleDbDataAdapter(string.Format(a.ExportStrings.bfe(), tableName), connectionString);
                adapter.Fill(fileDataTable);
                fileDataTable.AcceptChanges();
                return true;
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bff(), ex.Message);
            }
            finally
            {
                if (adapter is not null)
                {
                    adapter.Dispose();
                    adapter = null;
                }
            }

            return false;
        }
        /// <summary>
        /// Same steps as LoadFileTable, with the rows filled into folderDataTable, whose key on
        /// bec() decides which incoming rows update existing ones. Errors are logged under the same
        /// bff() text as LoadFileTable, so the log does not tell the two apart.
        /// </summary>
        private bool LoadFolderTable(string filePath)
        {
            string tableName;
            System.Data.OleDb.OleDbDataAdapter adapter = null;
            if (a.FileHelper.vk(filePath) == false)
            {
                return false;
            }

            string extendedProperties = a.ExportStrings.bfc();
            string connectionString = a.ExportStrings.bfd() + dataFolderPath + a.ExportStrings.ayo() + extendedProperties;
            tableName = filePath.Substring(filePath.LastIndexOf(a.ExportStrings.ι()) + 1);
            if (!IsSafeTableName(tableName))
            {
                return false;
            }
            try
            {
                adapter = new System.Data.OleDb.OleDbDataAdapter(string.Format(a.ExportStrings.bfe(), tableName), connectionString);
                adapter.Fill(folderDataTable);
                folderDataTable.AcceptChanges();
                return true;
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bff(), ex.Message);
            }
            finally
            {
                if (adapter is not null)
                {
                    adapter.Dispose();
                    adapter = null;
                }
            }

            return false;

        }

        /// <summary>
        /// Writes the file table to filePath as delimited text: a header of the four column names,
        /// then one line per row in table order, each built by the bey() format. Nothing is written
        /// unless exportFormat equals adm(), adn() or й(). directory is created when missing, but
        /// the file goes to filePath as given, which need not lie inside directory.
        /// </summary>
        public void WriteFileTableReport(string directory, string filePath)
        {
            try
            {
                if (exportFormat != a.ExportStrings.adm() && exportFormat != a.ExportStrings.adn() && exportFormat != a.ExportStrings.й())
                {
                    return;
                }

                // Directory.CreateDirectory also creates any missing parent folders.
                if (Directory.Exists(directory) == false)
                {
                    Directory.CreateDirectory(directory);
                }

                new ExportContracts.ExportState();
                // The delimiter comes from GetListDelimiter, and an empty result falls back to
                // aee().
                string separator = ExportContracts.__nf776f51e76bf0b3817de4de5.GetListDelimiter();
                if (separator == string.Empty)
                {
                    separator = a.ExportStrings.aee();
                }

                // FileMode.Create overwrites an existing report. The writer uses Encoding.Unicode,
                // so the file is UTF-16 little-endian with a byte order mark.
                using (FileStream stream = new FileStream(filePath, FileMode.Create))
                {
                    using (StreamWriter writer = new StreamWriter(stream, System.Text.Encoding.Unicode))
                    {
                        // bey() receives seven arguments, the four names with a separator between
                        // each pair, in the same order the row lines use below.
                        writer.WriteLine(string.Format(
                            a.ExportStrings.bey(), new object[]
                            {
                                        a.ExportStrings.bel(), separator, a.ExportStrings.bez(), separator, a.ExportStrings.bfa(),
                                        separator, a.ExportStrings.avi()
                            }));
                        foreach (DataRow row in fileDataTable.Rows)
                        {
                            writer.WriteLine(string.Format(
                                a.ExportStrings.bey(), new object[]
                                {
                                            row[a.ExportStrings.bel()].ToString(), separator,
                                            row[a.ExportStrings.bez()].ToString(), separator,
                                            row[a.ExportStrings.bfa()].ToString(), separator,
                                            row[a.ExportStrings.avi()].ToString()
                                }));
                        }

                        writer.Flush();
                        writer.Close();
                    }

                    stream.Close();
                }
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bfb(), ex.Message);
            }
        }
        /// <summary>
        /// Writes every item row to a new file at reportDirectory joined with bej(), creating
        /// reportDirectory when missing. FileMode.CreateNew throws IOException when that file
        /// already exists; the catch logs it and no report is written, so an existing report is
        /// left as it is.
        /// </summary>
        public void WriteItemReport()
        {
            try
            {
                if (Directory.Exists(reportDirectory) == false)
                {
                    Directory.CreateDirectory(reportDirectory);
                }

                new ExportContracts.ExportState();
                string separator = ExportContracts.__nf776f51e76bf0b3817de4de5.GetListDelimiter();
                if (separator == string.Empty)
                {
                    separator = a.ExportStrings.aee();
                }

                using (FileStream stream = new FileStream(reportDirectory + a.ExportStrings.bej(), FileMode.CreateNew, FileAccess.Write))
                {
                    using (StreamWriter writer = new StreamWriter(stream, System.Text.Encoding.Unicode))
                    {
                        // The header and each row list 24 of the table's 26 columns, leaving out
                        // ate() and bfn(), and they place ask() before avi() and avk(), unlike the
                        // table's column order. bek() therefore receives 47 arguments: 24 fields
                        // and the 23 separators between them.
                        writer.WriteLine(string.Format(
                            a.ExportStrings.bek(), new object[]
                            {
                                        a.ExportStrings.ave(), separator, a.ExportStrings.asi(), separator, a.ExportStrings.bel(), separator,
                                        a.ExportStrings.avh(), separator, a.ExportStrings.bem(), separator, a.ExportStrings.ben(), separator,
                                        a.ExportStrings.beo(), separator, a.ExportStrings.ass(), separator, a.ExportStrings.bep(), separator,
                                        a.ExportStrings.beq(), separator, a.ExportStrings.ask(), separator, a.ExportStrings.avi(), separator,
                                        a.ExportStrings.avk(), separator, a.ExportStrings.ber(), separator, a.ExportStrings.bes(), separator,
                                        a.ExportStrings.atb(), separator, a.ExportStrings.bet(), separator, a.ExportStrings.avl(), separator,
                                        a.ExportStrings.atz(), separator, a.ExportStrings.ajq(), separator, a.ExportStrings.beu(), separator,
                                        a.ExportStrings.bev(), separator, a.ExportStrings.bew(), separator, a.ExportStrings.abl()
                            }));
                        // Fields print through ToString, so a column left as DBNull, such as bev()
                        // when ViewName was empty, appears as an empty field.
                        foreach (DataRow row in itemDataTable.Rows)
                        {
                            writer.WriteLine(string.Format(
                                a.ExportStrings.bek(), new object[]
                                {
                                            row[a.ExportStrings.ave()].ToString(), separator,
                                            row[a.ExportStrings.asi()].ToString(), separator,
                                            row[a.ExportStrings.bel()].ToString(), separator,
                                            row[a.ExportStrings.avh()].ToString(), separator,
                                            row[a.ExportStrings.bem()].ToString(), separator,
                                            row[a.ExportStrings.ben()].ToString(), separator,
                                            row[a.ExportStrings.beo()].ToString(), separator,
                                            row[a.ExportStrings.ass()].ToString(), separator,
                                            row[a.ExportStrings.bep()].ToString(), separator,
                                            row[a.ExportStrings.beq()].ToString(), separator,
                                            row[a.ExportStrings.ask()].ToString(), separator,
                                            row[a.ExportStrings.avi()].ToString(), separator,
                                            row[a.ExportStrings.avk()].ToString(), separator,
                                            row[a.ExportStrings.ber()].ToString(), separator,
                                            row[a.ExportStrings.bes()].ToString(), separator,
                                            row[a.ExportStrings.atb()].ToString(), separator,
                                            row[a.ExportStrings.bet()].ToString(), separator,
                                            row[a.ExportStrings.avl()].ToString(), separator,
                                            row[a.ExportStrings.atz()].ToString(), separator,
                                            row[a.ExportStrings.ajq()].ToString(), separator,
                                            row[a.ExportStrings.beu()].ToString(), separator,
                                            row[a.ExportStrings.bev()].ToString(), separator,
                                            row[a.ExportStrings.bew()].ToString(), separator,
                                            row[a.ExportStrings.abl()].ToString()
                                }));
                        }

                        writer.Flush();
                        writer.Close();
                    }

                    stream.Close();
                }
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bex(), ex.Message);
            }
        }

        /// <summary>
        /// Builds the summary table with six columns: bea() holds int, bef() a Guid and the other
        /// four strings. The key is (bec, bef, bed) in that order, which differs from the column
        /// order, so a Find on this table must pass a bec value, a Guid and a bed value in that
        /// sequence. Errors are logged under ν(), where the other table builders use abp().
        /// </summary>
        private void CreateSummaryTable()
        {
            try
            {
                summaryDataTable = new DataTable();
                summaryDataTable.Columns.Add(new DataColumn(a.ExportStrings.bec(), typeof(string)));
                summaryDataTable.Columns.Add(new DataColumn(a.ExportStrings.bed(), typeof(string)));
                summaryDataTable.Columns.Add(new DataColumn(a.ExportStrings.bee(), typeof(string)));
                summaryDataTable.Columns.Add(new DataColumn(a.ExportStrings.beg(), typeof(string)));
                summaryDataTable.Columns.Add(new DataColumn(a.ExportStrings.bea(), typeof(int)));
                summaryDataTable.Columns.Add(new DataColumn(a.ExportStrings.bef(), typeof(Guid)));
                summaryDataTable.PrimaryKey = new DataColumn[]
                {
                    summaryDataTable.Columns[a.ExportStrings.bec()], summaryDataTable.Columns[a.ExportStrings.bef()],
                    summaryDataTable.Columns[a.ExportStrings.bed()]
                };
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ν(), a.ExportStrings.bei(), ex.Message);
            }
        }
    }
}
