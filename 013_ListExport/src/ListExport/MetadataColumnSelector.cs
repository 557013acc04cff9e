/*
 * Picks the list columns an export will write and keeps them twice: in order in the list uu and by
 * key in the dictionary ut. The first constructor maps given definitions through the context's
 * fields; the second takes every field of the list, only non-hidden fields passing a type test
 * plus the Ж() field, or named fields found one by one with the misses gathered into
 * MissingColumnsMessage. Per-column failures are logged and skipped. After Dispose the context and
 * collections are gone, so the properties return null or throw.
 */
namespace ListExport
{
    #region References
    using System;
    using System.Web;
    using System.Linq;
    using System.Windows;

    using Microsoft.SharePoint.Client;

    using Pelvera.Windows.Application;
    using System.Windows.Forms;
    using System.Collections.Generic;
    using Pelvera.SPListX.Exporting.Model;

#endregion

    internal partial class MetadataColumnSelector : IDisposable
    {
        #region private variables

        /// <summary>
        /// Never assigned by the first constructor.
        /// </summary>
        private MetadataOptions.ExportMetadataColumnsOptions exportOption;
        /// <summary>
        /// Set per requested name in ExportSelected mode and read only in that loop.
        /// </summary>
        private bool columnFound;
        /// <summary>
        /// Missing names, joined with Ч() after the first.
        /// </summary>
        private string missingColumns;
        /// <summary>
        /// Not reset within a constructor call, so it counts misses over all requested names.
        /// </summary>
        private int missingCount;
        /// <summary>
        /// Cleared at the start of each requested name, so only the text built on the last pass
        /// survives.
        /// </summary>
        private string missingColumnsMessage;

        #endregion

        #region constructor

        /// <summary>
        /// Takes every given column. The list receives each column mapped through the context,
        /// while the lookup keeps the unmapped column keyed by GetInternalName(). A column that throws is
        /// logged and skipped. A later duplicate key overwrites the earlier one in the lookup.
        /// </summary>
        public MetadataColumnSelector(RemoteSiteModel.ExportContext context, System.Collections.ObjectModel.ReadOnlyCollection<RemoteSiteModel.ColumnDefinition> columns)
        {
            missingColumns = string.Empty;
            missingColumnsMessage = string.Empty;
            try
            {
                libraryIdentity = context;
                uu = new List<RemoteSiteModel.ColumnDefinition>();
                ut = new Dictionary<string, RemoteSiteModel.ColumnDefinition>();
                foreach (RemoteSiteModel.ColumnDefinition column in columns)
                {
                    try
                    {
                        // If GetMatchingColumn throws, neither collection gets the column; if
                        // GetInternalName throws, the list keeps the mapped column while the
                        // lookup lacks it.
                        uu.Add(libraryIdentity.GetListFields().GetMatchingColumn(column));
                        ut[column.GetInternalName()] = column;
                    }
                    catch (Exception ex)
                    {
                        Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.О(), StringTable.Щ(), ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.О(), StringTable.Ъ(), ex.Message);
            }
        }

        /// <summary>
        /// exportAll overrides option. With null columnNames nothing is collected in any mode, even
        /// ExportAll, which never reads the names, and an option outside the three cases collects
        /// nothing either. An exception escaping the inner handlers is logged and rethrown, unlike
        /// in the first constructor.
        /// </summary>
        public MetadataColumnSelector(RemoteSiteModel.ExportContext context, System.Collections.ObjectModel.ReadOnlyCollection<string> columnNames, MetadataOptions.ExportMetadataColumnsOptions option, bool exportAll)
        {
            missingColumns = string.Empty;
            missingColumnsMessage = string.Empty;
            try
            {
                libraryIdentity = context;
                if (exportAll)
                {
                    exportOption = MetadataOptions.ExportMetadataColumnsOptions.ExportAll;
                }
                else
                {
                    exportOption = option;
                }
                uu = new List<RemoteSiteModel.ColumnDefinition>();
                ut = new Dictionary<string, RemoteSiteModel.ColumnDefinition>();
                if (columnNames != null)
                {
                    RemoteSiteModel.ColumnDefinition defaultColumn;
                    switch (exportOption)
                    {
                        case MetadataOptions.ExportMetadataColumnsOptions.ExportAll:
                            try
                            {
                                foreach (RemoteSiteModel.ColumnDefinition column in libraryIdentity.GetListFields())
                                {
                                    try
                                    {
                                        // Fields are taken in list order; a repeated internal name
                                        // keeps the last field in ut while uu holds both.
                                        uu.Add(column);
                                        ut[column.GetInternalName()] = column;
                                    }
                                    catch (Exception ex)
                                    {
                                        Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.О(), StringTable.П(), ex.Message);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.О(), StringTable.Р(), ex.Message);
                            }
                            break;

                        case MetadataOptions.ExportMetadataColumnsOptions.ExportAllUserDefined:
                            try
                            {
                                foreach (RemoteSiteModel.ColumnDefinition column in libraryIdentity.GetListFields())
                                {
                                    try
                                    {
                                        // A column is included only when
                                        // IsColumnHidden() is false and either its
                                        // GetFieldTypeName() value equals the constant
                                        // or IsFromBaseType() is false.
                                        if (!column.IsColumnHidden() && (column.GetFieldTypeName() == StringTable.С() || !column.IsFromBaseType()))
                                        {
                                            uu.Add(column);
                                            ut[column.GetInternalName()] = column;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.О(), StringTable.П(), ex.Message);
                                    }
                                }
                                try
                                {
                                    // The Ж() field is added even when hidden, unless
                                    // List.Contains, using the type's Equals, finds it already.
                                    // ut.Add throws ArgumentException on a key already present;
                                    // the column is then in uu but not ut, and the error is
                                    // logged.
                                    defaultColumn = libraryIdentity.GetListFields().GetByInternalNameOrTitle(StringTable.Ж());
                                    if (defaultColumn != null && !uu.Contains(defaultColumn))
                                    {
                                        uu.Add(defaultColumn);
                                        ut.Add(defaultColumn.GetInternalName(), defaultColumn);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.О(), StringTable.Т(), ex.Message);
                                }
                            }
                            catch (Exception ex)
                            {
                                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.О(), StringTable.Р(), ex.Message);
                            }
                            break;

                        case MetadataOptions.ExportMetadataColumnsOptions.ExportSelected:
                            // Each non-blank name is looked up once: it is reserved in ut with a
                            // null value before searching, so a repeat is only logged, and a name
                            // never found stays in ut mapped to null.
                            foreach (string columnName in columnNames)
                            {
                                columnFound = false;
                                missingColumnsMessage = string.Empty;
                                try
                                {
                                    // Blank names are skipped without counting as missing.
                                    if (columnName.Trim() != string.Empty)
                                    {
                                        if (!ut.ContainsKey(columnName))
                                        {
                                            ut.Add(columnName, null);
                                            foreach (RemoteSiteModel.ColumnDefinition column in libraryIdentity.GetListFields())
                                            {
                                                try
                                                {
                                                    // Matching ignores case and tries BYp5WZ() as is and
                                                    // with У() replaced by Ф(); the first matching field
                                                    // wins.
                                                    if (string.Compare(column.BYp5WZ(), columnName, true) == 0 || string.Compare(column.BYp5WZ().Replace(StringTable.У(), StringTable.Ф()), columnName, true) == 0)
                                                    {
                                                        uu.Add(column);
                                                        ut[columnName] = column;
                                                        columnFound = true;
                                                        break;
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.О(), StringTable.П(), ex.Message);
                                                }
                                            }
                                            if (!columnFound)
                                            {
                                                // Example: missing "A" then "B" gives "A" + Ч() +
                                                // "B".
                                                missingCount++;
                                                if (missingCount > 1)
                                                {
                                                    missingColumns = (missingColumns + StringTable.Ч() + columnName);
                                                }
                                                else
                                                {
                                                    missingColumns = missingColumns + columnName;
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // The repeat goes through the four-argument WriteToLog
                                            // with the name and Ц().
                                            Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.О(), StringTable.Р(), columnName, StringTable.Ц());
                                        }
                                    }
                                    // Once any name has been missed, the message is rebuilt from
                                    // ReadStringAt1312Len72(), the whole missing list and Ш(),
                                    // even on passes for blank or repeated names; with no misses
                                    // it stays empty.
                                    if (missingCount == 1)
                                    {
                                        missingColumnsMessage = missingColumnsMessage + StringTable.ReadStringAt1312Len72() + missingColumns + StringTable.Ш();
                                    }
                                    else if (missingCount > 1)
                                    {
                                        missingColumnsMessage = missingColumnsMessage + StringTable.ReadStringAt1312Len72() + missingColumns + StringTable.Ш();
                                    }
                                }
                                catch (Exception ex)
                                {
                                    Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.О(), StringTable.Р(), ex.Message);
                                }
                            }
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.О(), StringTable.О(), ex.Message);
                throw;
            }
        }

        #endregion constructor

        #region Properties
        public string MissingColumnsMessage
        {
            get
            {
                return missingColumnsMessage;
            }
            set
            {
                missingColumnsMessage = value;
            }
        }

        /// <summary>
        /// The constructor's context, or null after Dispose.
        /// </summary>
        public RemoteSiteModel.ExportContext Source
        {
            get { return libraryIdentity; }
        }

        /// <summary>
        /// A read-only wrapper over the live list, so later changes through ColumnList show through
        /// it; after Dispose this getter throws NullReferenceException.
        /// </summary>
        public System.Collections.ObjectModel.ReadOnlyCollection<RemoteSiteModel.ColumnDefinition> Columns
        {
            get { 
                return uu.AsReadOnly();
            }
        }

        /// <summary>
        /// Hands out the list itself; changes made through it are not reflected in ColumnLookup.
        /// </summary>
        public List<RemoteSiteModel.ColumnDefinition> ColumnList
        {
            get { 
                return uu;
            }
        }

        /// <summary>
        /// Keyed by internal name, or in ExportSelected mode by the requested name, where a null
        /// value marks a name that was not found.
        /// </summary>
        public Dictionary<string, RemoteSiteModel.ColumnDefinition> ColumnLookup
        {
            get { return ut; }
        }
        #endregion

        #region Methods IDisposable Members

        /// <summary>
        /// The list is cleared before release, so wrappers from Columns and references from
        /// ColumnList see it empty, while the dictionary is only dereferenced and keeps its entries
        /// for anyone holding it. A second call only repeats the null assignments.
        /// </summary>
        public void Dispose()
        {
            libraryIdentity = null;
            ut = null;
            if (uu != null)
            {
                uu.Clear();
                uu.TrimExcess();
                uu = null;
            }
        }

        #endregion
    }
}
