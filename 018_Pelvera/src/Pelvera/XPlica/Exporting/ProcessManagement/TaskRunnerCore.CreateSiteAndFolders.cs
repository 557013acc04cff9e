/*
 * Prepares destination structures for an export run: it flags required destination columns that
 * nothing feeds, fills default metadata on a folder for required fields, picks a new file or
 * folder name from the column mapping, creates missing folders along a path one segment at a time,
 * and creates the destination web for a source web. The methods pass results through shared
 * instance state, not return values. _newName is set by the RetrieveNewName methods and is read,
 * then cleared, by CreateSite. _metadataErrorDescription and the metadata error flags build up
 * across calls. CreateSite records its outcome in the action status fields, the web counters and a
 * freshly built _x64updater. Most of each method's work sits in a try block whose failures are
 * written to the error log rather than thrown.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;

using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application.Utility;
using Pelvera.SharePoint.Remoting.Common;
using Pelvera.Windows.Application.Text;
using Pelvera.SharePoint.Remoting;

using VWAXPlicaListManagement15 = Pelvera.XPlica.Exporting.XPlicaListManagement15;
using VWASOM = Pelvera.XPlica.Exporting.SOM;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {
        #region Methods

        /// <summary>
        /// Scans the destination list's fields for ones that are required, linked in the
        /// destination content type, have an empty SourceColumnHeader() and are not among the
        /// cached field values. Each such field sets _isMandatoryMetadataError and appends a
        /// message built around its ExportSettingsColumnHeader() to _metadataErrorDescription. When
        /// _destinationContentType is null, only the separator step below runs.
        /// </summary>
        private void CheckMandatoryColumnStateForFolder()
        {
            // A non-empty description that does not already end with the br.aad() value gets the
            // br.adt() value appended, so this call's messages stay apart from text left by
            // earlier calls.
            if (this._metadataErrorDescription != string.Empty && !this._metadataErrorDescription.EndsWith(VWAXPlicaListManagement15.br.aad()))
            {
                this._metadataErrorDescription = this._metadataErrorDescription + VWAXPlicaListManagement15.br.adt();
            }

            try
            {
                if (_destinationContentType != null)
                {
                    foreach (DocumentLibraryColumnSettings fieldSettings in _destinationList.GetFields())
                    {
                        // All conditions must hold. A field with any source column header counts
                        // as mapped and is skipped, and so is a field already present among
                        // _listCache.AllFields values.
                        if (fieldSettings != null && fieldSettings.isRequired() && _destinationContentType.FieldLinks.Contains(fieldSettings.InternalColumnName)
                            && fieldSettings.SourceColumnHeader() == string.Empty && !this._listCache.AllFields.ContainsValue(fieldSettings))
                        {
                            this._isMandatoryMetadataError = true;

                            // Checked again for each field, so every new message starts after the
                            // br.aad() value unless the description is empty or already ends with
                            // it.
                            if (this._metadataErrorDescription != string.Empty && !this._metadataErrorDescription.EndsWith(VWAXPlicaListManagement15.br.aad()))
                            {
                                this._metadataErrorDescription = this._metadataErrorDescription + VWAXPlicaListManagement15.br.aad();
                            }

                            this._metadataErrorDescription = this._metadataErrorDescription + VWAXPlicaListManagement15.br.abr() + fieldSettings.ExportSettingsColumnHeader() + VWAXPlicaListManagement15.br.bwj();
                            // The OR keeps an earlier true value. Otherwise the flag follows
                            // whether the description now holds any text.
                            this._isMetadataError = this._isMetadataError || this._metadataErrorDescription != string.Empty;
                        }
                    }
                }

            }
            catch (Exception ge)
            {
                // A failure part way through the scan is logged with the exception message. Flags
                // and messages set before the failure are kept.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(VWAXPlicaListManagement15.br.alf(), VWAXPlicaListManagement15.br.bwk(), 
                    VWAXPlicaListManagement15.br.bwl(), ge.Message);
            }
        }

        /// <summary>
        /// Does nothing when the export option is ExportAllUserDefined. Otherwise it handles each
        /// required destination field that is not a cached value and that no cached field names as
        /// its SourceInternalColumnName. For such a field it asks BuildSPMetadataHandlerSettings
        /// for values and attaches one of them to the folder. The value goes in as file metadata
        /// when the folder URL exists and as directory metadata when it does not.
        /// </summary>
        private void SuppressUnassociatedFieldsMetadataPromotion(FolderInfo folder)
        {
            if (this._taskSettings.Metadata.ExportSharePointColumns != Model.ExportSharePointColumnsOptions.ExportAllUserDefined)
            {
                // Overwritten by folder.IsUrlExist() before any use. If that call throws, the
                // catch block logs it and no metadata is added.
                bool isUrlExist = true;

                try
                {
                    // Queried once per folder, not per field, so every entry added in this call
                    // makes the same file-or-directory choice.
                    isUrlExist = folder.IsUrlExist();

                    foreach (DocumentLibraryColumnSettings fieldDestSettings in _destinationList.GetFields())
                    {
                        if (fieldDestSettings != null && fieldDestSettings.isRequired() && !_listCache.AllFields.ContainsValue(fieldDestSettings))
                        {
                            string FieldType = string.Empty;
                            string re = string.Empty;
                            // Fills FieldType and re through the ref parameters. Both start empty,
                            // so a field that sets neither contributes an empty value.
                            fieldDestSettings.BuildSPMetadataHandlerSettings(string.Empty, ref FieldType, ref re, false);

                            bool found = false;

                            // Linear search over the cached source fields. The first entry whose
                            // SourceInternalColumnName() equals the destination field's internal
                            // name marks the field as associated and ends the search.
                            foreach (DocumentLibraryColumnSettings fieldSourceSettings in this._listCache.AllFields.Values)
                            {
                                if (fieldDestSettings.InternalColumnName == fieldSourceSettings.SourceInternalColumnName())
                                {
                                    found = true;
                                    break;
                                }
                            }

                            if (!found)
                            {
                                if (isUrlExist)
                                {
                                    // A GetFileFolderObjectType() of 1 selects the re value; any
                                    // other value selects FieldType. The directory branch below
                                    // uses the same rule.
                                    if (_destinationList.GetFileFolderObjectType() == 1)
                                        folder.AddFileMetadata(fieldDestSettings.InternalColumnName, re);
                                    else
                                        folder.AddFileMetadata(fieldDestSettings.InternalColumnName, FieldType);
                                }
                                else
                                {
                                    if (_destinationList.GetFileFolderObjectType() == 1)
                                        folder.AddDirectoryMetadata(fieldDestSettings.InternalColumnName, re);
                                    else
                                        folder.AddDirectoryMetadata(fieldDestSettings.InternalColumnName, FieldType);
                                }   
                            }
                        }
                    }
                }
                catch (Exception ge)
                {
                    // The log entry includes the folder title. An exception stops processing of
                    // the remaining fields for this folder, but entries already added stay on it.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(VWAXPlicaListManagement15.br.alf(), VWAXPlicaListManagement15.br.bwh(), 
                        VWAXPlicaListManagement15.br.bwi(), folder.GetTitle(), ge.Message);
                }
            }
        }

        /// <summary>
        /// Sets _newName according to the file name option in the column mapping, using only the
        /// first metadata row found for the file. With no mapping settings, _newName is left as it
        /// was. TakeFromColumn also leaves it unchanged when the column or the row is missing.
        /// PreserveAfterEncoding clears it only when the system field key is absent, and leaves it
        /// unchanged when the key is found but the value checks fail.
        /// </summary>
        private void RetrieveNewNameForFile(string absoluteSourceFilePath)
        {
            DataRow[] rows = null;
            DataRow row = null;

            try
            {
                rows = GetMetadataRowForFile(absoluteSourceFilePath);

                // When several rows match, only the first is used. A null or empty result leaves
                // row null, which disables the TakeFromColumn branch.
                if (rows != null && rows.Length > 0)
                    row = rows[0];

                if (this._columnMappingSettings != null)
                {
                    switch (this._columnMappingSettings.MetadataSettings.FileNameOption)
                    {
                        case NameOptions.TakeFromColumn:
                            // Example: with FileName "DocTitle", a table that has a DocTitle
                            // column and a matching row, _newName becomes that cell's text. A
                            // DBNull cell gives an empty string through ToString().
                            if (this._metadataTable.Columns.Contains(this._columnMappingSettings.MetadataSettings.FileName) && row != null)
                            {
                                this._newName = row[this._columnMappingSettings.MetadataSettings.FileName].ToString();
                            }
                            break;
                        case NameOptions.SetManually:
                            // In this mode FileName holds the literal new name rather than a
                            // column name.
                            this._newName = this._columnMappingSettings.MetadataSettings.FileName;
                            break;
                        case NameOptions.PreserveAfterEncoding:

                            DocumentLibraryColumnSettings fileName = null;
                            // The system field is looked up in MappedSystemFields under the
                            // br.pg() key. Its value is then read from _propertiesTable under the
                            // field's RPC internal name.
                            if (_listCache.MappedSystemFields.TryGetValue(VWAXPlicaListManagement15.br.pg(), out fileName))
                            {
                                // Needs a non-null field, a non-null property value and an export
                                // header that differs from the br.pg() value. If any of these
                                // fails, _newName keeps its previous value.
                                if (fileName != null && _propertiesTable[RpcText.GetRpcInternalName(fileName.InternalColumnName)] != null
                                    && fileName.ExportSettingsColumnHeader() != VWAXPlicaListManagement15.br.pg())
                                {
                                    this._newName = _propertiesTable[RpcText.GetRpcInternalName(fileName.InternalColumnName)].ToString();
                                }
                            }
                            else
                            {
                                this._newName = string.Empty;
                            }
                            break;

                        default:
                            this._newName = string.Empty;
                            break;
                    }
                }
            }
            catch (Exception ge)
            {
                // Logged together with the source path. _newName keeps whatever value it had when
                // the exception occurred.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(VWAXPlicaListManagement15.br.mh(), VWAXPlicaListManagement15.br.bwg(), ge.Message, absoluteSourceFilePath);
            }
            finally
            {
                rows = null;
                row = null;
            }
        }

        /// <summary>
        /// The folder counterpart of RetrieveNewNameForFile, driven by FolderNameOption and
        /// FolderName and by GetMetadataRowForFolder. In PreserveAfterEncoding the lookup key is
        /// br.abx(), while the header comparison still uses br.pg(). As with files, _newName stays
        /// unchanged when no mapping settings exist or a branch's checks fail.
        /// </summary>
        private void RetrieveNewNameForFolder(string absoluteSourceFolderPath)
        {
            DataRow[] rows = null;
            DataRow row = null;

            try
            {
                rows = GetMetadataRowForFolder(absoluteSourceFolderPath);

                if (rows != null && rows.Length > 0)
                    row = rows[0];

                if (this._columnMappingSettings != null)
                {
                    switch (this._columnMappingSettings.MetadataSettings.FolderNameOption)
                    {
                        case NameOptions.TakeFromColumn:
                            if (this._metadataTable.Columns.Contains(this._columnMappingSettings.MetadataSettings.FolderName) && row != null)
                            {
                                this._newName = row[this._columnMappingSettings.MetadataSettings.FolderName].ToString();
                            }
                            break;
                        case NameOptions.SetManually:
                            this._newName = this._columnMappingSettings.MetadataSettings.FolderName;
                            break;
                        case NameOptions.PreserveAfterEncoding:

                            DocumentLibraryColumnSettings folderName = null;
                            // Only a missing key clears _newName. A found key whose checks fail
                            // leaves the previous name in place.
                            if (_listCache.MappedSystemFields.TryGetValue(VWAXPlicaListManagement15.br.abx(), out folderName))
                            {
                                if (folderName != null && _propertiesTable[RpcText.GetRpcInternalName(folderName.InternalColumnName)] != null
                                    && folderName.ExportSettingsColumnHeader() != VWAXPlicaListManagement15.br.pg())
                                {
                                    this._newName = _propertiesTable[RpcText.GetRpcInternalName(folderName.InternalColumnName)].ToString();
                                }
                            }
                            else
                            {
                                this._newName = string.Empty;
                            }
                            break;

                        default:
                            this._newName = string.Empty;
                            break;
                    }
                }
            }
            catch (Exception ge)
            {
                // Logged with the folder path. _newName keeps its value from before the failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(VWAXPlicaListManagement15.br.mh(), VWAXPlicaListManagement15.br.bwf(), 
                    ge.Message, absoluteSourceFolderPath);
            }
            finally
            {
                rows = null;
                row = null;
            }
        }

        /// <summary>
        /// Walks folder.RelativeUrl from the list root one segment at a time. For each cumulative
        /// prefix it fetches the folder and creates it if the URL does not exist. It returns false
        /// after the first failed creation or on any exception. Because folder is passed by ref, on
        /// return it refers to the last folder fetched, which on success is the folder for the full
        /// path.
        /// </summary>
        private bool CreateUnavailableFolders(ref FolderInfo folder)
        {
            bool isSuccess = true;
            string folderName = "";
            string completeUrl = "";

            try
            {
                completeUrl = folder.RelativeUrl;
                // Each br.abl() occurrence is replaced with the br.ϊ() value before the path is
                // trimmed and split.
                completeUrl = completeUrl.Replace(VWAXPlicaListManagement15.br.abl(), VWAXPlicaListManagement15.br.ϊ());

                // The list's default view URL prefix is removed, compared case-insensitively, so
                // the rest of the path is relative to the list.
                if (completeUrl.StartsWith(_destinationList.GetDefaultViewUrl(), StringComparison.InvariantCultureIgnoreCase))
                {
                    completeUrl = completeUrl.Substring(_destinationList.GetDefaultViewUrl().Length);
                }

                // Exactly one leading character is dropped when the path begins with the br.ϊ()
                // value.
                if (completeUrl.StartsWith(VWAXPlicaListManagement15.br.ϊ()))
                {
                    completeUrl = completeUrl.Substring(1);
                }

                // Example: "A/B//C" splits into "A", "B", "" and "C". The empty segment is
                // skipped, and three URLs are requested in turn: br.ϊ()+"A", then that plus
                // br.ϊ()+"B", then that plus br.ϊ()+"C".
                string[] allFolders = completeUrl.Split(new char[] { '/' });
                // Reset so it can be rebuilt cumulatively. On an exception, the log receives the
                // prefix reached at that point.
                completeUrl = string.Empty;

                // isSuccess is part of the loop condition, so the first failed creation stops the
                // walk before any deeper segment is tried.
                for (int i = 0; isSuccess && i < allFolders.Length; i++)
                {
                    folderName = allFolders[i].Trim();

                    if (!string.IsNullOrEmpty(folderName))
                    {
                        completeUrl = completeUrl + VWAXPlicaListManagement15.br.ϊ() + folderName;
                        // Every existing segment also replaces the caller's folder reference, not
                        // only the ones that get created.
                        folder = _destinationList.GetFolderByURL(completeUrl);
                        if (!folder.IsUrlExist())
                        {
                            isSuccess = folder.CreateUnmanagedFolder();
                        }
                    }
                }
            }
            catch (Exception ge)
            {
                isSuccess = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(VWAXPlicaListManagement15.br.mh(), VWAXPlicaListManagement15.br.bwe(), ge.Message, completeUrl);
            }

            return isSuccess;
        }

        /// <summary>
        /// Runs only when CreateTopLevelSite is set. It creates a destination subweb for the source
        /// web unless a reimport record marks this source as done or a subweb matching the source
        /// title already exists. It returns true when a web is created, or when creation is skipped
        /// but a non-empty template ID remains. In both of those cases _x64updater is rebuilt for
        /// the resulting web. Every other path, including any exception, returns false.
        /// </summary>
        private bool CreateSite(string templateID, Boolean isWebDeleted)
        {
            WebDetails destination = null;
            WebDetails sourceWeb = null;
            WebDetails webDetails;

            bool webIsExists = false;
            XPlicaListManagement12.SiteCreationDetails siteCollectionCreationDetails = null;
            bool returnValue = false;

            JSRemoteUpdater sourceJSRemoteUpdater = new JSRemoteUpdater(this._sourceCredentials, GetRequestParity(), this._sourceAuthenticationMode, _taskSettings.SourceSite.Provider, _parentWindow);
            // The destination updater is passed to each SPMetadataRemoteUpdater built below. Both
            // updaters are constructed outside the try block, so a constructor failure reaches the
            // caller instead of the log.
            JSRemoteUpdater destinationJSRemoteUpdater = new JSRemoteUpdater(this._destinationCredentials, GetRequestParity(), this._destinationAuthenticationMode, _taskSettings.DestinationSite.Provider, _parentWindow);
            
            try
            {
                destination = this._destinationWeb;
                sourceWeb = this._sourceWeb;
                // Starts as true; only the reimport check below can turn it off.
                _isElligleForWebExport = true;
                if (_taskSettings.SiteOptions.CreateTopLevelSite)
                {
                    _actionSource = _sourcePath;
                    _actionName = VWAXPlicaListManagement15.br.bvz();
                    _actionDestination = _destinationPath;

                    if (_isTaskReimport)
                    {
                        // On a reimport, looks up activity rows for this source path and index
                        // under the br.ns() key. Only the first row is checked. Export is skipped
                        // when that row's br.rt() column equals the source path and its br.xx()
                        // column equals the br.lb() value.
                        DataRow[] activities = this._taskSettings.GetReimportActivityRow(_actionSource, _sourceIndex.ToString(), VWAXPlicaListManagement15.br.ns());

                        if (activities.Length > 0)
                        {
                            DataRow activityRow = activities[0];

                            if (activityRow[VWAXPlicaListManagement15.br.rt()].ToString() == _actionSource
                                && activityRow[VWAXPlicaListManagement15.br.xx()].ToString() == VWAXPlicaListManagement15.br.lb())
                                _isElligleForWebExport = false;
                        }
                    }

                    //Web
                    UpdateRunnerUI(_actionName, _index, TaskRunnerCore.UIUpdateState.Migration);
                    
                                         
                        // An ineligible web skips all of the following, including
                        // TrackImportProcess, and the method returns false.
                        if (_isElligleForWebExport)
                        {
                            // Creation needs either a current _x64updater that reports
                            // CanUpdateSystemMetadata or a destination version family newer than
                            // SP2010. Otherwise the web is marked failed with the br.agx() remark
                            // and counted in _entryWebErrors.
                            if ((this._x64updater != null && this._x64updater.CanUpdateSystemMetadata) || destination.GetVersion().GetVersionFamily() > SPVersionFamily.SP2010)
                            {
                                siteCollectionCreationDetails = new XPlicaListManagement12.SiteCreationDetails();

                                // The source title is the argument used to find an existing
                                // destination subweb. If one is found, _destinationPath switches
                                // to it and no new web is created.
                                webDetails = destination.GetSubWebByWebID(sourceWeb.GetTitle());

                                if (webDetails != null)
                                {
                                    webIsExists = true;
                                    _destinationPath = webDetails.GetWebSiteUrl();
                                }

                                string RelativeUrlName = string.Empty;

                                // When the source has a web ID, the new web's relative URL is the
                                // text after the last br.ϊ() in its site URL. Otherwise the title
                                // is used as the relative URL.
                                if (sourceWeb.GetWebID() != null)
                                {
                                    RelativeUrlName = sourceWeb.GetWebSiteUrl().Substring(sourceWeb.GetWebSiteUrl().LastIndexOf(VWAXPlicaListManagement15.br.ϊ()) + 1);
                                }
                                else
                                {
                                    RelativeUrlName = sourceWeb.GetTitle();
                                }

                                // Template mapping runs only for a new web when target templates
                                // are loaded. The template name for templateID goes through
                                // MapSiteTemplate, and the mapped name is resolved back to an ID.
                                // If the mapped name has no ID, templateID becomes empty and
                                // failure status and remarks are set, which blocks creation below.
                                // If nothing matches templateID, or the mapped name is empty, the
                                // incoming templateID is kept.
                                if (this._targetWebTemplates != null && !webIsExists)
                                {
                                    string webTemplateMapped = string.Empty;

                                    var webTemplates = from webTemplate in _targetWebTemplates.Cast<WebTemplateDetails>()
                                                       where string.Equals(webTemplate.webTemplateId, templateID, StringComparison.InvariantCultureIgnoreCase)
                                                       select webTemplate.WebTemplate;

                                    if(webTemplates.Any())
                                    {
                                        webTemplateMapped = webTemplates.First();

                                        webTemplateMapped = MapSiteTemplate(sourceWeb.GetWebSiteUrl(), webTemplateMapped);

                                        if (!string.IsNullOrEmpty(webTemplateMapped))
                                        {
                                            var webTemplateIDs = from webTemplate in _targetWebTemplates.Cast<WebTemplateDetails>()
                                                                 where string.Equals(webTemplate.WebTemplate, webTemplateMapped, StringComparison.InvariantCultureIgnoreCase)
                                                                 select webTemplate.webTemplateId;

                                            if(webTemplateIDs.Any())
                                            {
                                                templateID = webTemplateIDs.First();
                                            }
                                            else
                                            {
                                                this._actionStatusIndex = -1;
                                                this._actionResult = -1;
                                                this._actionStatus = VWAXPlicaListManagement15.br.bwa();

                                                returnValue = false;

                                                templateID = string.Empty;

                                                // The remark depends on whether the task type equals
                                                // br.tc() and whether the source version family is
                                                // SP2007, giving one of four remark strings.
                                                if (this._taskSettings.TaskType == VWAXPlicaListManagement15.br.tc())
                                                {
                                                    if (this._sourceWeb.GetVersion().GetVersionFamily() == SPVersionFamily.SP2007)
                                                        this._actionRemarks = VWAXPlicaListManagement15.br.bhh();
                                                    else
                                                        this._actionRemarks = VWAXPlicaListManagement15.br.bhf();
                                                }
                                                else
                                                {
                                                    if (this._sourceWeb.GetVersion().GetVersionFamily() == SPVersionFamily.SP2007)
                                                        this._actionRemarks = VWAXPlicaListManagement15.br.bhi();
                                                    else
                                                        this._actionRemarks = VWAXPlicaListManagement15.br.bhg();
                                                }
                                            }
                                        }
                                    }
                                }

                                string msg = string.Empty;
                                string id = string.Empty;

                                // Creation needs both a missing web and a non-empty template ID.
                                // Otherwise the else branch decides success without creating
                                // anything.
                                if (!webIsExists && templateID != string.Empty)
                                {
                                    siteCollectionCreationDetails.SiteUrl = RelativeUrlName;
                                    siteCollectionCreationDetails.Language = sourceWeb.GetLanguage();
                                    siteCollectionCreationDetails.SiteDescription = sourceWeb.GetDescription();
                                    // A non-empty _newName, set earlier by a RetrieveNewName call,
                                    // overrides the source title as the site name.
                                    siteCollectionCreationDetails.SiteName = (this._newName == string.Empty) ? sourceWeb.GetTitle() : this._newName;
                                    siteCollectionCreationDetails.Template = templateID;
                                    siteCollectionCreationDetails.QuickLaunchEnabled = false;
                                    siteCollectionCreationDetails.UniquePermissions = sourceWeb.isUniquePermissions();

                                    // The List permission option forces UniquePermissions to
                                    // false. Any other option copies the source web's setting.
                                    if ((_taskSettings.PermissionSettings.optionType == Model.SPPermissionSettings.PermissionOptionType.List) && (this._taskSettings.PermissionSettings.optionType != Model.SPPermissionSettings.PermissionOptionType.None))
                                    {
                                        siteCollectionCreationDetails.UniquePermissions = false;
                                    }
                                    else
                                    {
                                        siteCollectionCreationDetails.UniquePermissions = sourceWeb.isUniquePermissions();
                                    }

                                    // For destinations newer than SP2010, the web is created
                                    // through destination.CreateSite with rebased URLs. Older
                                    // destinations go through _x64updater.CreateWeb with the
                                    // details object, which that path alone uses in full.
                                    if (destination.GetVersion().GetVersionFamily() > SPVersionFamily.SP2010)
                                    {
                                        string masterPageUri = null;
                                        string siteLogoUri = null;
                                        string fontSchemaUriForWeb = null;
                                        string fontSchemaUriForList = null;
                                        string customMasterUri = null;
                                        string kwUrl = "";

                                        if (_taskSettings.WebPageOption.MasterPageOption == Model.WebPageOptions.MasterPageOptions.Migrate)
                                        {
                                            // With master page migration, the source web's path is
                                            // replaced by the new web's path in the source master
                                            // URLs. The new web's path is the destination URL plus
                                            // br.ϊ() plus RelativeUrlName. The results are passed
                                            // to CreateSite as the two fontSchema arguments.
                                            string fromPathForMaster = new Uri(sourceWeb.GetWebSiteUrl()).AbsolutePath;
                                            string toPathForMaster = new Uri(destination.GetWebSiteUrl() + VWAXPlicaListManagement15.br.ϊ() + RelativeUrlName).AbsolutePath;

                                            fontSchemaUriForWeb = sourceWeb.GetSiteMasterUrl().Replace(fromPathForMaster, toPathForMaster);
                                            fontSchemaUriForList = sourceWeb.GetSiteCustomMasterUrl().Replace(fromPathForMaster, toPathForMaster);
                                        }

                                        if (_taskSettings.WebPageOption.ThemeOption == Model.WebPageOptions.ThemeOptions.Migrate)
                                        {
                                            // Theme URLs are rebased from the source site
                                            // collection path to the destination's, in four cases
                                            // chosen by whether each path equals br.ϊ(). Example
                                            // of the last case: with paths "/sites/a" and
                                            // "/sites/b", "/sites/a/_catalogs/x.master" becomes
                                            // "/sites/b/_catalogs/x.master".
                                            string fromPathForTheme = new Uri(sourceWeb.GetSiteCollectionUrl()).AbsolutePath;
                                            string toPathForTheme = new Uri(destination.GetSiteCollectionUrl()).AbsolutePath;

                                            if (string.Equals(fromPathForTheme, VWAXPlicaListManagement15.br.ϊ(), StringComparison.InvariantCultureIgnoreCase)
                                                            && string.Equals(toPathForTheme, VWAXPlicaListManagement15.br.ϊ(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                masterPageUri = sourceWeb.GetMasterPageUrl();
                                                customMasterUri = sourceWeb.GetCustomMasterUrl();
                                                siteLogoUri = sourceWeb.FontSchemaURL;
                                            }
                                            else if (string.Equals(fromPathForTheme, VWAXPlicaListManagement15.br.ϊ(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                // Only the source path equals br.ϊ(), so the
                                                // destination path is prefixed. Empty source URLs
                                                // stay empty rather than becoming a bare prefix.
                                                if (string.IsNullOrEmpty(sourceWeb.GetMasterPageUrl()))
                                                    masterPageUri = "";
                                                else
                                                    masterPageUri = toPathForTheme.Trim() + sourceWeb.GetMasterPageUrl().Trim();

                                                if (string.IsNullOrEmpty(sourceWeb.GetCustomMasterUrl()))
                                                    customMasterUri = ""; 
                                                else
                                                    customMasterUri = toPathForTheme.Trim() + sourceWeb.GetCustomMasterUrl().Trim();

                                                if (string.IsNullOrEmpty(sourceWeb.FontSchemaURL))
                                                    siteLogoUri = ""; 
                                                else
                                                    siteLogoUri = toPathForTheme.Trim() + sourceWeb.FontSchemaURL.Trim();
                                            }
                                            else if (string.Equals(toPathForTheme, VWAXPlicaListManagement15.br.ϊ(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                // Only the destination path equals br.ϊ(), so the
                                                // source path is removed from each URL.
                                                masterPageUri = sourceWeb.GetMasterPageUrl().Replace(fromPathForTheme, "");
                                                customMasterUri = sourceWeb.GetCustomMasterUrl().Replace(fromPathForTheme, "");
                                                siteLogoUri = sourceWeb.FontSchemaURL.Replace(fromPathForTheme, "");
                                            }
                                            else
                                            {
                                                masterPageUri = sourceWeb.GetMasterPageUrl().Replace(fromPathForTheme, toPathForTheme);
                                                customMasterUri = sourceWeb.GetCustomMasterUrl().Replace(fromPathForTheme, toPathForTheme);
                                                siteLogoUri = sourceWeb.FontSchemaURL.Replace(fromPathForTheme, toPathForTheme);

                                            }
                                        }

                                        // The home page URL is rebased only when it starts with
                                        // br.ϊ() and with the source web's path; otherwise it is
                                        // passed unchanged. Example: a source path "/sites/a/team"
                                        // replaced by a new path "/sites/b/team" turns
                                        // ".../sites/a/team/Home.aspx" into
                                        // ".../sites/b/team/Home.aspx".
                                        if(!string.IsNullOrEmpty(sourceWeb.GetHomePageUrl()) && sourceWeb.GetHomePageUrl().StartsWith(VWAXPlicaListManagement15.br.ϊ()))
                                        {
                                            kwUrl = sourceWeb.GetHomePageUrl();
                                            string fromPathForKwUrl = new Uri(sourceWeb.GetWebSiteUrl()).AbsolutePath;
                                            if (kwUrl.StartsWith(fromPathForKwUrl.Trim()))
                                            {
                                                string toPathForKw = new Uri(destination.GetWebSiteUrl() + VWAXPlicaListManagement15.br.ϊ() + RelativeUrlName).AbsolutePath;
                                                kwUrl = kwUrl.Replace(fromPathForKwUrl, toPathForKw);
                                            }
                                        }
                                        else
                                        {
                                            kwUrl = sourceWeb.GetHomePageUrl();
                                        }

                                        // Returns the new web's id and reports problems through
                                        // msg. An empty msg is treated as success below.
                                        id = destination.CreateSite((_newName == string.Empty) ? sourceWeb.GetTitle() : this._newName, sourceWeb.GetDescription(), templateID,
                                            RelativeUrlName, sourceWeb.GetLanguage(), siteCollectionCreationDetails.UniquePermissions, kwUrl, masterPageUri, customMasterUri, siteLogoUri, fontSchemaUriForWeb, fontSchemaUriForList, ref msg);
                                    }
                                    else
                                    {
                                        id = this._x64updater.CreateWeb(destination.GetVersionNumber().ToString(), siteCollectionCreationDetails, out msg);
                                    }

                                    // Rebuilt for the returned id whether or not msg reports an
                                    // error, replacing the updater checked earlier.
                                    this._x64updater = new VWASOM.SPMetadataRemoteUpdater(id, destination.GetSiteCollectionUrl(), destinationJSRemoteUpdater, destination.GetVersion());

                                    // On success the id is recorded once in _sitesCreatedByXPlica,
                                    // and the status text depends on isWebDeleted.
                                    // _entryWebCompleted is incremented and _destinationPath is
                                    // set to the id.
                                    if (msg == string.Empty)
                                    {
                                        if (!_sitesCreatedByXPlica.Contains(id))
                                        {
                                            _sitesCreatedByXPlica.Add(id);
                                        }

                                        this._actionStatusIndex = 1;
                                        this._actionResult = 1;

                                        if (isWebDeleted)
                                            this._actionStatus = VWAXPlicaListManagement15.br.bwb();
                                        else
                                            this._actionStatus = VWAXPlicaListManagement15.br.bwc();

                                        returnValue = true;

                                        this._entryWebCompleted++;

                                        //to set the path
                                        _destinationPath = id;
                                    }
                                    else
                                    {
                                        this._actionStatusIndex = -1;
                                        this._actionResult = -1;
                                        this._actionStatus = VWAXPlicaListManagement15.br.bwa();
                                        this._actionRemarks = msg;
                                    }
                                }
                                else
                                {
                                    // With a non-empty template ID this still counts as success.
                                    // The updater is bound to _destinationPath, which points at
                                    // the existing web when one was found. An existing web is
                                    // counted in _entryWebIgnored whatever the template ID.
                                    if (templateID != string.Empty)
                                    {
                                        returnValue = true;

                                        this._x64updater = new VWASOM.SPMetadataRemoteUpdater(this._destinationPath, destination.GetSiteCollectionUrl(), destinationJSRemoteUpdater, destination.GetVersion());
                                    }

                                    if (webIsExists)
                                        this._entryWebIgnored++;
                                }
                            }
                            else
                            {
                                this._actionStatusIndex = -1;
                                this._actionResult = -1;
                                this._actionStatus = VWAXPlicaListManagement15.br.bwa();
                                this._actionRemarks = VWAXPlicaListManagement15.br.agx();

                                this._entryWebErrors++;
                            }

                            // Progress is tracked for every eligible web, whether it succeeded,
                            // failed or was skipped.
                            this.TrackImportProcess();
                        }
                }
            }
            catch (Exception se)
            {
                // Any exception makes the result false and is logged with the exception message.
                returnValue = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(VWAXPlicaListManagement15.br.bmc(), VWAXPlicaListManagement15.br.bwd(), se.Message);
            }
            finally
            {
                // Cleared in every case, so a name picked for this web cannot carry over. This
                // matters because the RetrieveNewName methods can leave _newName unchanged.
                _newName = string.Empty;
            }

            return returnValue;
        }
        
        #endregion
    }
}
