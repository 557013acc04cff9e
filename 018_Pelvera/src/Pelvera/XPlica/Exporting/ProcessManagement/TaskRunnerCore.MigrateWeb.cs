/*
 * Decides, for each source item, folder, web or area, whether and where it should be written into
 * the destination, and records the outcome whenever it is not written. BeginListItemExport and
 * BeginFolderItemExport return true when the caller should go on with the export and false when
 * the object is skipped, rejected or failed. Along the way they fill shared instance fields such
 * as _targetItem, the _action* report fields and the _entry* counters. MigrateWeb and MigrateArea
 * resolve a destination web through GetAssociateDestinationWeb and pass it to ExportWeb, or log a
 * failure entry. Because every method reads and writes the same instance state, calls must run one
 * at a time, and the _action* values set just before TrackImportProcess describe the outcome being
 * recorded.
 */
using System;
using System.IO;
using System.Data;
using System.Web;
using System.Web.Services;
using System.Collections.Specialized;
using System.Xml.Serialization;
using System.Collections.Generic;

using Pelvera.Common.XPlica;


using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.ResponseManagement;
using Pelvera.SharePoint.Remoting.Common;
using Pelvera.SharePoint.Remoting.Constants;
using Pelvera.SharePoint.Remoting.Common.TaxonomyConfiguration;
using Pelvera.SharePoint.Remoting.Common.Models;

using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;

using Pelvera.XPlica.Exporting.Model;
using static Pelvera.XPlica.Exporting.Model.ItemOptions;
using Pelvera.XPlica.Exporting.Configuration;
using Pelvera.XPlica.Exporting.ProcessManagement.ExportingHistoryReportCreator;
using Pelvera.XPlica.Exporting.PermissionManagement;
using Pelvera.XPlica.Exporting.TaxonomyManagement.Configuration;
using Pelvera.XPlica.Exporting.PermissionManagement.Configuration;
using Pelvera.XPlica.Exporting.UserProfileManagement.Configuration;


using Pelvera.DMS;
using Pelvera.DMS.Constants;
using Pelvera.DMS.Common;
using Pelvera.DMS.Common.Models;
using Pelvera.DMS.Common.Models.Enumerations;
using Pelvera.DMS.RequestManagement;
using Pelvera.DMS.ResponseManagement;
using Pelvera.XPlica.Reports.Common;
using Pelvera.DMS.ClientManagement;
using Pelvera.Common.XPlica.Logger;
using Pelvera.DMS.Resources;
using PelveraResources = Pelvera.DMS.Resources;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Linq;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Methods

        #region Source Tagged List Items

        /// <summary>
        /// Returns true when the caller should write sourceItem and false when the item is skipped,
        /// rejected, already current or failed. If the destination list's base type is
        /// DocumentLibrary, the whole decision block is bypassed and true is returned. For other
        /// lists, CreateNew proceeds at once. Update also proceeds at once when the list was
        /// created by XPlica; otherwise it searches for a matching destination item through the
        /// reference columns and applies the existing-item option. When no match is found, the item
        /// proceeds. innerProcessIndex is not read here.
        /// </summary>
        private bool BeginListItemExport(RemoteItem sourceItem, RemoteFolder destinationFolder, double innerProcessIndex, bool doesListCreatedByXPlica)
        {
            // Cleared at the start of every call so that a value left by an earlier item is not
            // carried over.
            _versionSuppressRequired = false;

            RemoteObjectType itemType = RemoteObjectType.None;
            object objTargetItem = null;

            Boolean formulationSuccess = true;

            // Maps each destination reference field to its HTML-encoded source value, and these
            // pairs become the conditions of the CAML search. Adding the same destination field
            // twice throws, and the outer catch then turns that into a false result.
            Dictionary<RemoteField, string> destinationLookUpColumnValuesForCreation = new Dictionary<RemoteField, string>();

            try
            {

                // GetHashCode on an enum returns its underlying integer, so this compares the
                // list's base type number with the DocumentLibrary value.
                if (_destinationList.GetBaseType() != BaseType.DocumentLibrary.GetHashCode())
                {
                    _isPreExportActionDone = false;

                    GetUploadFileName(sourceItem.GetName());

                    if (_taskSettings.ItemOptions.ItemAction == ItemActionOptions.CreateNew)
                    {
                        return true;
                    }
                    else if (_taskSettings.ItemOptions.ItemAction == ItemActionOptions.Update)
                    {
                        if (doesListCreatedByXPlica)
                        {
                            return true;
                        }

                        // _sourceReferenceColumnName may hold several comma-separated column
                        // names. Each name is trimmed, resolved on both sides and contributes one
                        // entry to the search.
                        if (!string.IsNullOrEmpty(_sourceReferenceColumnName))
                        {
                            _referenceFields = new NameValueCollection();

                            foreach (string field in _sourceReferenceColumnName.Split(','))
                            {

                                string sourceField = string.Empty;
                                // Nothing in this loop assigns _destinationReferenceColumnName or
                                // _destinationReferenceField directly, yet the loop reads both of
                                // them right after this call.
                                GetDestinationAssociateReferenceField(field.Trim(), field.Trim());
                                // When a column mapping targets the destination reference column,
                                // the mapped source column becomes the source field. Otherwise the
                                // configured name is used on the source side too. For example, a
                                // configured name "DocId" mapped from source "LegacyId" gives the
                                // source field "LegacyId". Matching ignores case, and First takes
                                // the earliest mapping when there are several.
                                var listItems = _columnMappingSettings.ColumnMapping.columns.Where(targetColumns =>
                                string.Equals(_destinationReferenceColumnName, targetColumns.Destination, StringComparison.InvariantCultureIgnoreCase));

                                if (listItems.Any())
                                {
                                    sourceField = listItems.First().Source;
                                    GetSourceAssociateReferenceField(sourceField);
                                }

                                else
                                {
                                    GetSourceAssociateReferenceField(field.Trim());
                                    sourceField = field.Trim();
                                }

                                // _sourceReferenceValue, tested further down, is read only after
                                // this call.
                                GetReferenceValue(sourceItem, sourceField);

                                // A missing source or destination reference column marks the item
                                // as an error with result -700 and updates all three trackers. The
                                // break leaves any remaining columns unprocessed.
                                if (_sourceReferenceField == null)
                                {
                                    _actionResult = -700;
                                    _actionRemarks = "";
                                    _actionStatus = "The source reference column '" + field.Trim() + "' is missing from the source library.";
                                    _entryItemErrors++;
                                    TrackImportProcess();
                                    TrackTaskProcessDetails();
                                    TrackListItemProcessCount();
                                    formulationSuccess = false;
                                    break;

                                }
                                if (_destinationReferenceField == null)
                                {
                                    _actionResult = -700;
                                    _actionRemarks = "";
                                    _actionStatus = "The destination reference column '" + field.Trim() + "' is missing from the destination library.";
                                    _entryItemErrors++;
                                    TrackImportProcess();
                                    TrackTaskProcessDetails();
                                    TrackListItemProcessCount();
                                    formulationSuccess = false;
                                    break;
                                }


                                // A null or empty source value adds no entry, so a column with no
                                // value on the source item does not narrow the search.
                                if (_sourceReferenceValue != string.Empty && _sourceReferenceValue != null)
                                {
                                    // The value is HTML-encoded before it is placed in query text,
                                    // so characters such as < or & do not break the CAML XML.
                                    destinationLookUpColumnValuesForCreation.Add(_destinationReferenceField, HttpUtility.HtmlEncode(_sourceReferenceValue));
                                }

                                // Cleared so that the next column's null checks test only what
                                // that column resolved, not a value left from the previous column.
                                _sourceReferenceField = null;
                                _destinationReferenceField = null;
                            }
                            // This runs even after a column has failed; the resulting _exportQuery
                            // is used only while formulationSuccess is still true.
                            PrepareCAMLQuery(destinationLookUpColumnValuesForCreation);
                            if (formulationSuccess)
                            {
                                // The search runs recursively through every subfolder of
                                // destinationFolder, and itemType reports the kind of object that
                                // matched.
                                objTargetItem = destinationFolder.ItemExists(_exportQuery, ref itemType, SPViewScope.Recursive);

                                if (itemType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Item)
                                {
                                    _targetItem = objTargetItem as RemoteItem;
                                }
                                else if (destinationFolder.GetList().GetTemplateType() == ListTemplateType.DiscussionBoard.GetHashCode() && itemType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.File)
                                {
                                    // On a discussion board, a match reported as File is cast to
                                    // RemoteFolder, and that folder's list item becomes the
                                    // target.
                                    _targetItem = (objTargetItem as RemoteFolder).GetItem();
                                }

                                // When neither branch above matched, _targetItem keeps whatever
                                // value it held before this call. With no existing target, the
                                // method falls through and returns true.
                                if (_targetItem != null && _targetItem.Exists)
                                {
                                    // With since-last-update, a destination item changed at or
                                    // after the source item is skipped. For example, destination
                                    // 10:05 against source 10:00 gives Compare ≥ 0 and returns
                                    // false. When the source is newer, the item proceeds unless
                                    // the option is Skip, which falls through to the Skip branch
                                    // below.
                                    if (_isSinceLastUpdateUsed)
                                    {
                                        DateTime itemlastchangedtime = sourceItem.GetLastChangedTime();
                                        if (DateTime.Compare(_targetItem.GetLastChangedTime(), itemlastchangedtime) >= 0)
                                            return false;
                                        else
                                        {
                                            if (_taskSettings.ItemOptions.Option != ExistingItemSettingsOptions.Skip)
                                                return true;
                                        }

                                    }
                                    if (_taskSettings.ItemOptions.Option == ExistingItemSettingsOptions.Overwrite)
                                    {
                                        return true;
                                    }
                                    else if (_taskSettings.ItemOptions.Option == ExistingItemSettingsOptions.CreateNewVersion)
                                    {
                                        // CreateNewVersion proceeds when the destination keeps
                                        // versions, or when neither list does. Only the case of a
                                        // versioned source and an unversioned destination is
                                        // reported, as a version suppress with result -10 and
                                        // status index -4.
                                        if (_destinationList.IsVersioningEnabled())
                                        {
                                            return true;
                                        }
                                        else if (!_sourceList.IsVersioningEnabled() && !_destinationList.IsVersioningEnabled())
                                        {
                                            return true;
                                        }
                                        else
                                        {
                                            formulationSuccess = false;

                                            _actionResult = -10;
                                            _actionSourceItemName = sourceItem.GetDisplayName();
                                            _actionStatus = "Version suppress";
                                            _actionRemarks = "Versioning turned off";
                                            _actionStatusIndex = -4;

                                            _entryItemErrors++;

                                            TrackImportProcess();
                                            TrackTaskProcessDetails();
                                            TrackListItemProcessCount();
                                        }
                                    }
                                    else if (_taskSettings.ItemOptions.Option == ExistingItemSettingsOptions.Skip)
                                    {
                                        // Skip is counted as ignored rather than as an error and
                                        // uses result 2. Only TrackImportProcess runs here, while
                                        // the error paths also update task details and list item
                                        // counts.
                                        formulationSuccess = false;

                                        _actionResult = 2;
                                        _actionSourceItemName = sourceItem.GetDisplayName();
                                        _actionDestinationItemName = _targetItem.GetDisplayName();
                                        _actionDestinationFileVersion = _targetItem.GetVersion().ToString();
                                        _actionStatus = "The destination item is not exported as confirmed by the user.";
                                        _actionRemarks = "";
                                        _entryItemIgnored++;

                                        TrackImportProcess();
                                    }

                                }
                            }
                        }

                        else if (_isNoReferenceColumnFound && !string.Equals(_taskSettings.ItemOptions.ReferenceTemplateName, PelveraResources.UpdateNoTagTypes.NoTag, StringComparison.InvariantCultureIgnoreCase))
                        {
                            // Reached when no reference columns are configured. If reference
                            // columns were flagged as missing and the template is not NoTag, the
                            // item fails with -700, and _referenceColumnRemarks supplies the
                            // remarks. Otherwise formulationSuccess stays true and the item
                            // proceeds.
                            formulationSuccess = false;
                            _actionResult = -700;
                            _actionStatus = "All update option columns are not found in " + _taskSettings.ItemOptions.ReferenceTemplateName + " template.";
                            _actionRemarks = _referenceColumnRemarks;
                            _entryItemErrors++;
                            TrackImportProcess();
                            TrackTaskProcessDetails();
                            TrackListItemProcessCount();
                        }
                    }
                }
            }
            catch (Exception e)
            {
                formulationSuccess = false;
                // Only the exception message is logged, and the method returns false.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Exporting:ProcessManagement->TaskRunnerBase", "BeginExport", e.Message);
            }
            return formulationSuccess;
        }
        #endregion Source Tagged List Items

        #region Source Library Folders

        /// <summary>
        /// targetFolder starts as destinationFolder and is replaced by the result of CreateFolder,
        /// so the caller gets back a folder on every path that gets past that call. Returns true
        /// for CreateNew and for Update with Overwrite or CreateNewVersion. Returns false for Skip
        /// or an exception. It also returns true when PrepareFolderImport fails, or when Update
        /// finds no existing folder. innerProcessIndex is not read.
        /// </summary>
        private bool BeginFolderItemExport(RemoteFolder sourceFolder, RemoteFolder destinationFolder, double innerProcessIndex, ref RemoteFolder targetFolder)
        {
            bool itemExportSuccess = true;
            targetFolder = destinationFolder;
            try
            {
                RetrieveNewNameForFolder(sourceFolder.GetPath());
                _isPreExportActionDone = false;

                string uploadFolderName = GetUploadFolderName(sourceFolder.GetName());
                // Builds a server-relative URL; for example, "/sites/a/Shared Documents" plus "/"
                // plus "Reports" gives "/sites/a/Shared Documents/Reports".
                string uploadFolderPath = destinationFolder.GetServerRelativeUrl() + @"/" + uploadFolderName;



                //CreateFolder.
                targetFolder = _destinationList.CreateFolder(uploadFolderName, uploadFolderPath, true);

                // This runs before PrepareFolderImport, which receives the newly created folder
                // together with the source folder.
                InitializeFolderImport();

                if (PrepareFolderImport(targetFolder, sourceFolder))
                {
                    if (_taskSettings.ItemOptions.ItemAction == ItemActionOptions.CreateNew)
                    {
                        // Under CreateNew, the folder's list item becomes _targetItem when it
                        // exists, but the method proceeds either way.
                        if (targetFolder.GetItem() != null && targetFolder.GetItem().Exists)
                        {
                            _targetItem = targetFolder.GetItem();
                        }
                        return true;
                    }

                    else if (_taskSettings.ItemOptions.ItemAction == ItemActionOptions.Update)
                    {
                        // A folder counts as existing when either its list item exists or the
                        // folder's own Exists flag is set.
                        if ((targetFolder.GetItem() != null && targetFolder.GetItem().Exists) || targetFolder.Exists)
                        {
                            switch (_taskSettings.ItemOptions.Option)
                            {
                                case ExistingItemSettingsOptions.Skip:
                                    // Skip records result 2 with the destination path and item
                                    // name, increments _entryFolderErrors and returns false.
                                    if (targetFolder != null)
                                    {
                                        _targetItem = targetFolder.GetItem();
                                    }
                                    _actionResult = 2;
                                    _actionDestination = targetFolder.GetPath();
                                    _actionDestinationItemName = _targetItem.GetDisplayName();
                                    _actionStatus = "The destination item is not exported as confirmed by the user";
                                    _actionRemarks = "";
                                    _entryFolderErrors++;
                                    TrackImportProcess();
                                    return false;

                                case ExistingItemSettingsOptions.Overwrite:
                                    return true;

                                // Unlike list items, CreateNewVersion on a folder makes no
                                // versioning check. It only takes the folder's item as _targetItem
                                // when that item exists.
                                case ExistingItemSettingsOptions.CreateNewVersion:
                                    if (targetFolder.GetItem() != null && targetFolder.GetItem().Exists)
                                    {
                                        _targetItem = targetFolder.GetItem();
                                    }
                                    return true;
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                itemExportSuccess = false;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Exporting:ProcessManagement->TaskRunnerBase", "BeginExport", e.Message);
            }

            return itemExportSuccess;
        }
        #endregion Source Library Folders
        #region Source Webs

        /// <summary>
        /// Stores the first lookup field seen for each list in _listWithLookupColumns. Later calls
        /// for a list already present leave the stored field unchanged, and nothing is stored while
        /// the dictionary is null. Exceptions are logged and not rethrown.
        /// </summary>
        public void AddLookupList(RemoteList list, RemoteField field)
        {
            RemoteField sFields = null;

            try
            {
                if (_listWithLookupColumns != null && !_listWithLookupColumns.TryGetValue(list, out sFields))
                {
                    _listWithLookupColumns.Add(list, field);
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Exporting:ProcessManagement->SxHelper", "AddLookupList", e.Message);
            }
        }

        /// <summary>
        /// When CanProceed is set and PrepareWebExport accepts the web, this finds the matching
        /// destination web and exports into it. The out flag tells ExportWeb whether that web
        /// already existed. An exception is only logged and produces no tracked entry.
        /// </summary>
        private void MigrateWeb(RemoteWeb web, RemoteWeb parentWeb, RemoteWeb destinationWeb, bool doesRootWebNewlyCreated)
        {
            if (CanProceed)
            {
                try
                {
                    if (PrepareWebExport(web))
                    {
                        // Cleared so that no list from a previously processed web is taken as the
                        // current destination list for this web.
                        _destinationList = null;
                        bool webDestinationAlreadyExists = false;
                        RemoteWeb newDestinationWebSite = GetAssociateDestinationWeb(web, destinationWeb, _siteTemplateName, doesRootWebNewlyCreated, out webDestinationAlreadyExists);

                        if (newDestinationWebSite != null)
                        {
                            ExportWeb(web, newDestinationWebSite, webDestinationAlreadyExists);
                        }
                        else
                        {
                            // Without a destination, nothing under this web can be exported, so
                            // the web, its subweb count, its list count and its item count are all
                            // added as errors. For example, a web with 2 subwebs, 5 lists and 40
                            // items adds 3 web errors, 5 list errors and 40 item errors.
                            _actionSource = web.GetUrl();
                            _actionDestination = "";
                            _actionSourceBaseURL = web.GetUrl();
                            _actionDestinationBaseURL = "";
                            _actionResult = -800;
                            _actionSourceItemName = web.GetDisplayName();
                            _actionDestinationItemName = "";
                            _actionSorceItemID = web.GetId().ToString();
                            _actionStatus = "Destination web site not found";
                            _actionStatusIndex = -1;
                            _entryWebErrors++;
                            _entryWebErrors += (ulong)web.GetSubWebCount();
                            _entryListErrors += (ulong)web.GetListCount();
                            _entryItemErrors += (ulong)web.GetItemCount();
                            TrackImportProcess();
                        }
                    }

                    else
                    {
                        // A web rejected by PrepareWebExport is recorded with result 2, one web
                        // error and the parent web's URL as its base URL. Its contents are not
                        // added to any counter.
                        _actionResult = 2;
                        _actionSource = web.GetUrl();
                        _actionDestination = "";
                        _actionSourceBaseURL = parentWeb.GetUrl();
                        _actionDestinationBaseURL = "";
                        _actionSourceItemName = web.GetDisplayName();
                        _actionDestinationItemName = "";
                        _actionSorceItemID = web.GetId().ToString();
                        _actionStatus = "Destination web site not migrated";
                        _entryWebErrors++;
                        TrackImportProcess();
                    }
                }

                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Exporting:ProcessManagement->TaskRunnerBase", "MigrateWeb", e.Message);
                }
            }
        }

        /// <summary>
        /// Exports the area's subsite, but only when one exists and its URL differs, ignoring case,
        /// from sourceWeb. An area whose subsite is sourceWeb itself returns without any record.
        /// </summary>
        private void MigrateArea(RemoteArea area, RemoteWeb sourceWeb, RemoteWeb destinationWeb, bool doesRootWebNewlyCreated)
        {
            RemoteWeb subSite = area.GetSubSite();

            if ((subSite != null) && (!string.Equals(subSite.GetUrl(), sourceWeb.GetUrl(), StringComparison.InvariantCultureIgnoreCase)))
            {
                // The rejection check runs on sourceWeb rather than on the subsite, and before
                // CanProceed is tested, so a rejection is recorded even when CanProceed is false.
                if (!PrepareWebExport(sourceWeb))
                {
                    _actionResult = 2;
                    _actionSource = sourceWeb.GetUrl();
                    _actionSourceBaseURL = area.GetUrl();
                    _actionDestinationBaseURL = destinationWeb.GetUrl();
                    _actionDestination = "";
                    _actionSourceItemName = sourceWeb.GetDisplayName();
                    _actionDestinationItemName = "";
                    _actionSorceItemID = sourceWeb.GetId().ToString();
                    _actionStatus = "Destination web site not migrated";
                    _entryWebErrors++;

                    TrackImportProcess();

                    return;
                }
                if (CanProceed)
                {
                    try
                    {
                        bool webDestinationAlreadyExists = false;
                        RemoteWeb newDestinationWebSite = GetAssociateDestinationWeb(subSite, destinationWeb, _siteTemplateName, doesRootWebNewlyCreated, out webDestinationAlreadyExists);

                        if (newDestinationWebSite != null)
                        {
                            ExportWeb(subSite, newDestinationWebSite, webDestinationAlreadyExists);
                        }
                        else
                        {
                            // Unlike MigrateWeb, a missing destination here adds a single web
                            // error and does not count the subsite's subwebs, lists or items.
                            _actionSource = subSite.GetUrl();
                            _actionDestination = "";
                            _actionSourceBaseURL = subSite.GetUrl();
                            _actionDestinationBaseURL = "";
                            _actionResult = -800;
                            _actionSourceItemName = subSite.GetDisplayName();
                            _actionDestinationItemName = "";
                            _actionSorceItemID = subSite.GetId().ToString();
                            _actionStatus = "Destination web site not found";
                            _actionStatusIndex = -1;
                            _entryWebErrors++;
                            TrackImportProcess();
                        }
                    }

                    catch (Exception e)
                    {
                        // The exception is logged under the MigrateArea name only, and no tracked
                        // entry is written.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Exporting:ProcessManagement->TaskRunnerBase", "MigrateArea", e.Message);
                    }
                }
            }
        }
        #endregion Source Webs

        #endregion Methods

    }
}
