// Steps of the main TaskRunnerCore partials that no file of the first commit holds (missing from the first commit):
// - SPWeb.ExportWeb (.InventoryProcess): loads what the batch inventory counts next (the web's sub webs and lists, fresh).
// - UpdateExportLibraryPairSettings (.PrepareExport, .RunTask): records the source/destination library pair in the run's library
//   settings (TaskRunnerCore.LibrarySettingsAndLogs's LibrarySettings tables, saved by SerializeLibrarySettings). Its body is carried over
//   from .LibrarySettingsAndLogs's PersistLibraryPair/AddLibrary (another version's form over its SharePointList and insertedListItems)
//   onto this version's lists (IXPlicaList) and list cache (ListDetailsCache.DestinationFields, which keeps the same column tables).
// - ExportFile (.RunTask: a single document of a library): the file counterpart of .ExportListItem's ExportListItem. The item's file
//   versions chosen by the task's version options (CanExportFile, as .ExportListItem chooses them), then the current file, are
//   written through WriteFile (.WriteFile), which tracks each one itself.
using System;
using System.Collections.Generic;
using System.Data;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Schema;
using IContentTypeField = RemoteSiteModel.RemoteListField;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class WebExportMembers
    {
        /// <summary>
        /// Loads the web's sub webs and lists anew, as the inventory then counts them (GetWebsCount, GetListsCount,
        /// GetListItemsCount). The one model loads a web's structure whole: the filter and the master page and theme
        /// choices decide what a later export copies, not what is loaded here.
        /// </summary>
        public static void ExportWeb(this SPWeb web, Pelvera.Windows.Application.UI.ProcessStatusUpdater updater, string exportFilter, bool migrateMasterPage, bool migrateTheme)
        {
            web.ResetListCollection();
            _ = web.Webs;
            _ = web.Lists;
        }
    }

#if MAIN_TASKRUNNERCORE
    public partial class TaskRunnerCore
    {
        /// <summary>
        /// Records the pair once, with both libraries and the column associations the list cache found; the remarks and
        /// the content types used are written on every call.
        /// </summary>
        private void UpdateExportLibraryPairSettings(IXPlicaList sourceList, IXPlicaList destinationList)
        {
            LibrarySettings.ExportLibraryPairRow exportLibraryPairRow = null;
            string sourceUrl = sourceList.List.AbsoluteUrl;
            string destinationUrl = destinationList.List.AbsoluteUrl;
            try
            {
                exportLibraryPairRow = this.exportLibraryPair.Rows.Find(new object[] { sourceUrl, destinationUrl }) as LibrarySettings.ExportLibraryPairRow;
                if (exportLibraryPairRow == null)
                {
                    exportLibraryPairRow = this.exportLibraryPair.AddExportLibraryPairRow(sourceUrl, destinationUrl, this.remarks);
                    this.AddLibrary(sourceList);
                    this.AddLibrary(destinationList);

                    if (_listCache != null)
                    {
                        foreach (KeyValuePair<IContentTypeField, LibraryMetadataColumn> entry in _listCache.SourceLibraryMetadataColumns)
                        {
                            try
                            {
                                this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow, entry.Value.DisplayName, entry.Value.ColumnType, entry.Key.GetInternalName(), entry.Key.GetFieldType(), true, entry.Key.IsRequired(), 0);
                            }
                            catch (Exception objException)
                            {
                                LogManager.GetLogger().WriteToLog(ResourceStrings.aaq(), ResourceStrings.ayu(), ResourceStrings.bfa(), objException.Message);
                            }
                            finally
                            {
                                this.associatedField.AcceptChanges();
                            }
                        }

                        // Only unmatched source fields are recorded here.
                        foreach (KeyValuePair<IContentTypeField, IContentTypeField> entryColumn in _listCache.SourceListAssociatedFields)
                        {
                            if (entryColumn.Value == null && entryColumn.Key != null)
                            {
                                this.LogFieldEvent(sourceUrl, destinationUrl, entryColumn.Key.GetDisplayName(), "");
                                this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow, entryColumn.Key.GetDisplayName(), entryColumn.Key.GetFieldType(), "", "", false, false, 0);
                            }
                        }

                        foreach (string fieldName in _listCache.SourceListUnavailableFields)
                        {
                            this.LogFieldEvent(sourceUrl, destinationUrl, fieldName, string.Format(ResourceStrings.ayv(), fieldName));
                            this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow, fieldName, ResourceStrings.ayw(), "", "", false, false, 0);
                        }

                        foreach (string fieldName in _listCache.SourceListSystemFields)
                        {
                            this.LogFieldEvent(sourceUrl, destinationUrl, fieldName, string.Format(ResourceStrings.ayx(), fieldName));
                            this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow, fieldName, ResourceStrings.ayy(), "", "", false, false, 0);
                        }

                        foreach (KeyValuePair<DataColumn, IContentTypeField> externalEntry in _listCache.ExternalSourceAssociatedFields)
                        {
                            DataColumn externalCT = externalEntry.Key;
                            try
                            {
                                IContentTypeField externalField = externalEntry.Value;
                                if (externalField != null)
                                {
                                    // The last argument marks the row as coming from an external source (1).
                                    this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow, externalCT.ColumnName, ResourceStrings.aza(), externalField.GetInternalName(), externalField.GetFieldType(), true, externalField.IsRequired(), 1);
                                }
                                else
                                {
                                    if ((string.Compare(ResourceStrings.acz(), externalCT.ColumnName, true, System.Globalization.CultureInfo.InvariantCulture) == 0) ||
                                        (string.Compare(ResourceStrings.ada(), externalCT.ColumnName, true, System.Globalization.CultureInfo.InvariantCulture) == 0) ||
                                        (string.Compare(ResourceStrings.adb(), externalCT.ColumnName, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                                    {
                                        continue;
                                    }
                                    if (!_listCache.ExternalSourceAssociatedColumns.Contains(externalCT))
                                    {
                                        this.LogFieldEvent(sourceUrl, destinationUrl, externalCT.ColumnName, "");
                                    }
                                    this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow, externalCT.ColumnName, ResourceStrings.aza(), "", "", false, false, 1);
                                }
                            }
                            catch (Exception objException)
                            {
                                LogManager.GetLogger().WriteToLog(ResourceStrings.aaq(), ResourceStrings.ayu(), objException.Message);
                            }
                            finally
                            {
                                this.associatedField.AcceptChanges();
                            }
                        }
                    }
                }

                exportLibraryPairRow.Remarks = this.remarks;
                exportLibraryPairRow.AcceptChanges();
                if (_listCache != null)
                {
                    foreach (KeyValuePair<string, ContentTypeSource> entry in _listCache.UsedContentTypes)
                    {
                        this.externalContentType.AddExternalContentTypeRow(exportLibraryPairRow, entry.Key, (int)entry.Value);
                    }
                }
                this.externalContentType.AcceptChanges();
            }
            catch (Exception exp)
            {
                LogManager.GetLogger().WriteToLog(ResourceStrings.aaq(), ResourceStrings.ayu(), exp.Message);
            }
            finally
            {
                this.exportLibraryPair.AcceptChanges();
            }
        }

        /// <summary>Stores the library once per URL, with its content types and custom columns.</summary>
        private void AddLibrary(IXPlicaList inpLibrary)
        {
            SPList list = inpLibrary.List;
            try
            {
                LibrarySettings.LibraryRow libraryRow = this.library.Rows.Find(new object[] { list.AbsoluteUrl }) as LibrarySettings.LibraryRow;
                if (libraryRow == null)
                {
                    libraryRow = this.library.AddLibraryRow(list.AbsoluteUrl, list.Title, list.ServerTemplate.ToString(), list.BaseType.ToString(), list.ServerTemplate.ToString(), "");
                    bool isDefaultContentType = true;
                    foreach (SPContentType ct in list.ContentTypes)
                    {
                        this.contentType.AddContentTypeRow(libraryRow, ct.Name, isDefaultContentType);
                        isDefaultContentType = false;
                    }
                    foreach (SPField metadataColumn in list.Fields)
                    {
                        // Only custom fields are stored as library columns.
                        if (!metadataColumn.FromBaseType)
                        {
                            this.libraryColumn.AddLibraryColumnRow(libraryRow, metadataColumn.InternalName, metadataColumn.Type, true, metadataColumn.Required);
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                LogManager.GetLogger().WriteToLog(ResourceStrings.aaq(), ResourceStrings.ayu(), list.AbsoluteUrl, exp.Message);
            }
            finally
            {
                this.library.AcceptChanges();
                this.contentType.AcceptChanges();
            }
        }

        /// <summary>
        /// Exports one document of a library into destinationFolder: the file versions the task's version options
        /// choose, oldest first, then the current file, each through WriteFile.
        /// </summary>
        private void ExportFile(SPListItem sourceItem, SPFolder destinationFolder, double innerProcessIndex, bool doesListCreatedByXPlica)
        {
            try
            {
                SPFile sourceFile = sourceItem.File();
                if (sourceFile == null)
                {
                    // An item without a document is exported as a list item.
                    ExportListItem(sourceItem, destinationFolder, innerProcessIndex, doesListCreatedByXPlica);
                    return;
                }
                if (!PrepareListExport(_sourceList))
                {
                    return;
                }
                _totalFiles++;
                _actionSourceItemName = sourceFile.Name;
                Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType versionType = _taskSettings.FileOptions.VersionType;

                if (versionType != Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LatestVersion && sourceFile.FileVersions != null)
                {
                    int expVersionNumber = sourceFile.FileVersions.Count;
                    if (versionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LastNVersions)
                    {
                        expVersionNumber = (expVersionNumber - _taskSettings.FileOptions.VersionNRange) + 1;
                    }
                    foreach (SPFileVersion fileVersion in sourceFile.FileVersions)
                    {
                        if (!CanProceed || _isFileImportFailed)
                        {
                            break;
                        }
                        if (versionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LastNVersions)
                        {
                            expVersionNumber--;
                        }
                        if (CanExportFile(expVersionNumber, fileVersion.ID, fileVersion.Created))
                        {
                            _isLatestVersion = false;
                            _totalFileVersions++;
                            WriteFile(destinationFolder, fileVersion, fileVersion.Properties);
                        }
                    }
                }

                if (CanProceed && !_isFileImportFailed && CanExportFile(-1, sourceItem.VersionID, sourceItem.VersionLabel))
                {
                    _isLatestVersion = true;
                    WriteFile(destinationFolder, sourceFile, sourceFile.Properties);
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore", "ExportFile", exception.Message);
            }
        }
    }
#endif
}
