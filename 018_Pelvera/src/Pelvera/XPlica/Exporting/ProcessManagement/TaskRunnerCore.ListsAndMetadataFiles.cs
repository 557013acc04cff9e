/*
 * Loads the external metadata table and the batch file for an export task and opens source and
 * destination SharePoint lists through a request manager, recording in shared fields which web and
 * metadata updater belong to each side. It then builds the per-list details cache and the flags
 * that later item processing reads. ReadExternalMetadataTable or its paged form fills
 * _metadataTable and _metadataColumns, and GetList sets _sourceWeb, _destinationWeb, _x64updater
 * and _x64updaterSource. CacheList passes _metadataColumns and _x64updater into the new
 * ListDetailsCache, and the check-in requirement check reads _metadataTable and _listCache, so the
 * reads and list lookups have to run before CacheList. Failures are mostly logged, counted in
 * _overallErrors or written to the action remarks and status text, and are not rethrown.
 */
using Microsoft.SharePoint.Client;
using File = System.IO.File;
using Microsoft.SharePoint.Client.Taxonomy;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Xml;
using Pelvera.DMS;
using Pelvera.SMI;
using Pelvera.SMI.InformationServer;
using Pelvera.SMI.Provider;
using Pelvera.SPM;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.UI;
using Pelvera.Windows.Application.Usage;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.SOM;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    // The import allowance of the foundation (017), not the export allowance of Pelvera.XPlica (035) that the enclosing namespace finds first.
    using EvalRestrictor = Pelvera.Windows.Application.Usage.EvalRestrictor;
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region "Class Members"

        /// <summary>
        /// Returns true only when the lookup accepts the configured metadata file and sheet. If the
        /// lookup simply returns false, the method returns false without changing
        /// _doesMetadataFileExists, _metadataTable or _metadataColumns, so values from an earlier
        /// read stay in place.
        /// </summary>
        private bool ReadExternalMetadataTable()
        {
            try
            {
                if (_taskSettings.Lookup.IsValidMetadataTable(_taskSettings.Lookup.MetadataFile, _taskSettings.Lookup.MetadataSheet))
                {
                    _doesMetadataFileExists = "Found";
                    // The lookup's ContentTable becomes the shared table that CacheList and
                    // PerformOverwriteCheckInRequirementCheck read later. A non-null
                    // _metadataTable on its own is enough to make an overwrite check-in required.
                    _metadataTable = _taskSettings.Lookup.ContentTable;
                    // The column list is rebuilt on every successful read. With a MetadataOption
                    // other than the two handled cases it stays empty, but the method still
                    // returns true.
                    _metadataColumns = new List<DataColumn>();
                    switch (_taskSettings.Lookup.MetadataOption)
                    {
                        case MetadataOptions.ImportAll:
                            foreach (DataColumn _dc in _metadataTable.Columns)
                            {
                                _metadataColumns.Add(_dc);
                            }
                          
                            break;
                        case MetadataOptions.ImportSelected:

                            foreach (string _column in _taskSettings.Lookup.Columns)
                            {
                                // DataColumnCollection's string indexer returns null for a name
                                // the table does not contain, so each such configured name adds a
                                // null entry to the list.
                                _metadataColumns.Add(_metadataTable.Columns[_column]);
                            }
                            break;
                    }
                    return true;

                }
            }
            catch (Exception ex)
            {
                // Every exception is logged and counted. The status text then tells a missing file
                // apart from any other failure: a fixed message when the file is absent, otherwise
                // the trimmed exception text.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.alf(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.axj(), ex.Message);
                _overallErrors++;
                if (!File.Exists(_taskSettings.Lookup.MetadataFile))
                {
                    _doesMetadataFileExists = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.axh();
                }
                else
                {
                    _doesMetadataFileExists = ex.Message.Trim();
                }
            }
            return false;
        }

        /// <summary>
        /// Does the same as ReadExternalMetadataTable but uses the overload that also reports the
        /// row count through rowCount, and logs under a different message on failure.
        /// </summary>
        private bool ReadExternalMetadataTableAsPage(out long rowCount)
        {
            // Assigned first so the out parameter has a value on every path, including the catch
            // path.
            rowCount = 0;
            // Set before the try block, so paging stays switched on even when the read fails or
            // throws.
            _taskSettings.Paginate = true;
            try
            {
                if (_taskSettings.Lookup.IsValidMetadataTable(_taskSettings.Lookup.MetadataFile, _taskSettings.Lookup.MetadataSheet, out rowCount))
                {
                    _doesMetadataFileExists = "Found";
                    _metadataTable = _taskSettings.Lookup.ContentTable;

                    _metadataColumns = new List<DataColumn>();
                    switch (_taskSettings.Lookup.MetadataOption)
                    {
                        case MetadataOptions.ImportAll:
                            foreach (DataColumn _dc in _metadataTable.Columns)
                            {
                                _metadataColumns.Add(_dc);
                            }

                            break;
                        case MetadataOptions.ImportSelected:

                            foreach (string _column in _taskSettings.Lookup.Columns)
                            {
                                _metadataColumns.Add(_metadataTable.Columns[_column]);
                            }
                            break;
                    }
                    
                    return true;

                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.alf(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.axi(), ex.Message);
                _overallErrors++;
                if (!File.Exists(_taskSettings.Lookup.MetadataFile))
                {
                    _doesMetadataFileExists =Pelvera.XPlica.Exporting.XPlicaListManagement15.br.axh();
                }
                else
                {
                    _doesMetadataFileExists = ex.Message.Trim();
                }
            }
            return false;
        }

        

        /// <summary>
        /// Checks the batch source and stores the number of rows the check reports in
        /// _importSourceCount. Returns true only when the check succeeds. _doesBatchFileExists is
        /// written on every path, but _overallErrors grows only when an exception is thrown, not
        /// when the check just returns false.
        /// </summary>
        private bool ReadBatchFile()
        {
            try
            {
                
                // With retry set to CurrentJob (a retry of this job), the internal retry file is read. Any other retry option
                // reads the batch file. Both use the same sheet name.
                if (_taskSettings.retry.option != RetryOptions.CurrentJob)
                {
                    // _importSourceCount is passed as an out argument, so the field holds whatever
                    // count the check writes, even when the check returns false.
                    if (_taskSettings.ExportItems.IsValidMetadataTable(_taskSettings.BatchOptions.BatchFileName, _taskSettings.BatchOptions.BatchSheetName, out _importSourceCount))
                    {
                        _doesBatchFileExists = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.app();

                        return true;
                    }
                    else
                    {
                        _doesBatchFileExists = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.axc();
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.mh(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.axd(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.axe());
                    }
                }
                else
                {
                    // Reads the internal retry file with the same sheet name as the batch file.
                    // Only the status text set on failure differs from the other branch.
                    if (_taskSettings.ExportItems.IsValidMetadataTable(_taskSettings.BatchOptions.InternalItemsToRetryFile, _taskSettings.BatchOptions.BatchSheetName, out _importSourceCount))
                    {
                        _doesBatchFileExists = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.app();
                        return true;
                    }
                    else
                    {
                        _doesBatchFileExists = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.axf();
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.mh(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.axd(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.axe());
                    }                   
                }
             
            }
            catch (Exception ex)
            {
                // The status text uses the same rule as the metadata readers: a fixed message when
                // the batch file is absent, otherwise the trimmed exception text.
                _overallErrors++;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.mh(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.axg(), ex.Message);
                if (!File.Exists(_taskSettings.BatchOptions.BatchFileName))
                {
                    _doesBatchFileExists = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.axh();
                }
                else
                {
                    _doesBatchFileExists = ex.Message.Trim();
                }
            }
            return false;
        }

        #region SharePoint Assemblies Wrapping 

        /// <summary>
        /// True only while a destination metadata updater exists and reports that it can update
        /// system metadata. GetList sets _x64updater to null when creating it fails, which makes
        /// this false.
        /// </summary>
        bool IsRomWSAccessible
        {
            get
            {
                return _x64updater!=null && _x64updater.CanUpdateSystemMetadata;
            }
        }

        /// <summary>
        /// Needs a source-side updater created by GetList and a permission option other than
        /// DoNotMigrate. It does not ask the updater anything.
        /// </summary>
        bool IsSourceRomWSAccessible
        {
            get
            {
                return _x64updaterSource != null && _taskSettings.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate;
            }
        }

        /// <summary>
        /// Opens the web for the url, fetches the list and records the web as the source or
        /// destination web. It configures the list and the metadata updater for that side and
        /// returns the list. It returns null, with errorMessage and the action remarks set, when a
        /// request fails, and null without an error message when the web has no list at that url.
        /// </summary>
        private SPList GetList(string url, RequestManager requestManager, SharePointEnvironment targetEnvironment,
        ref string errorMessage)
        {
            SPWeb _web = null;
            SPList _list = null;
            string _mediaServiceBaseUrl = string.Empty;
            string _groupNameError = "";

            // Removes any number of trailing '/' and '\' characters, so "site/Docs//" becomes
            // "site/Docs". The equality checks against the web's own url below depend on this.
            url = url.TrimEnd('/', '\\');

            try
            {
                _web = requestManager.GetWeb(url, ref _groupNameError);

                _web.SetFillInFieldAppendOption(_taskSettings.Metadata.FillInFieldAppendType);
             
                _list = _web.GetList(url);

                // Only the destination side also loads the list templates of its web, into
                // _targetListTemplates.
                if (targetEnvironment == SharePointEnvironment.SourceSharePoint)
                {
                    _sourceWeb = _web;
                }
                else
                {
                    _destinationWeb = _web;
                    _targetListTemplates = _destinationWeb.GetListTemplates();
                }
                // The flag is set when the trimmed url equals the web's own url, ignoring case,
                // which means a site url was given rather than a list url. Neither flag is ever
                // reset to false here.
                if (targetEnvironment == SharePointEnvironment.SourceSharePoint && string.Equals(_web.GetUrl(), url.Trim(), StringComparison.InvariantCultureIgnoreCase))
                {
                    _isSourceSiteUrlGiven = true;
                }
                else if (targetEnvironment == SharePointEnvironment.DestinationSharePoint && string.Equals(_web.GetUrl(), url.Trim(), StringComparison.InvariantCultureIgnoreCase))
                {
                    _isDestinationSiteUrlGiven = true;
                }

                if (_list != null)
                {
                    // Only for a destination web of SharePoint 2007 or later. Any earlier
                    // destination updater is disposed before a new one is created, so one instance
                    // is held at a time.
                    if (_web.GetWebMode().GetSharePointVersion() >= SPVersionFamily.SharePoint2007 && targetEnvironment == SharePointEnvironment.DestinationSharePoint)
                    {
                        try
                        {
                            _list.SetFillInFieldAppendOption(_taskSettings.Metadata.FillInFieldAppendType);
                            if (_x64updater != null)
                            {
                                _x64updater.Dispose();
                                _x64updater = null;
                            }
                            _x64updater = new SPMetadataRemoteUpdater(_web.GetUrl(), _web.GetUserName(), requestManager, _web.GetWebMode());
                            // The list is marked as the media base library only when its url
                            // equals the drop-off library url that the updater reports, compared
                            // without regard to case.
                            _mediaServiceBaseUrl = _x64updater.GetDropOffLibraryUrl(_web.GetUrl());
                            if (_list.GetUrl().Equals(_mediaServiceBaseUrl, StringComparison.InvariantCultureIgnoreCase))
                            {
                                _list.SetMediaBaseItemProperty(true);
                            }
                            else
                            {
                                _list.SetMediaBaseItemProperty(false);
                            }
                        }
                        catch (Exception ex) { _x64updater = null; ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.alf(), XPlicaListManagement15.Resources.MessageResourceStrings.ErrorCreatingRomWebServiceIntance, new object[] { url, _web.GetUrl(), ex.Message }); }

                    }

                    // The source-side updater is created outside any inner try, so a failure here
                    // goes to the outer catch blocks and the method returns null.
                    if (targetEnvironment == SharePointEnvironment.SourceSharePoint && _web.GetWebMode().GetSharePointVersion() >= SPVersionFamily.SharePoint2007)
                    {
                        if (_x64updaterSource != null)
                        {
                            _x64updaterSource.Dispose();
                            _x64updaterSource = null;
                        }
                        _x64updaterSource = new SPMetadataRemoteUpdater(_web.GetUrl(), _web.GetUserName(), requestManager, _web.GetWebMode());
                        _list.RequestManager.SetConnectionType(Pelvera.SharePoint.Remoting.ConnectionType.ConectedThroughProduct);
                    }

                    // Date and time formats come from the lookup settings and are applied to
                    // source and destination lists alike.
                    _list.SetDateFormat(_taskSettings.Lookup.DateFormat);
                    _list.SetTimeFormat(_taskSettings.Lookup.TimeFormat);
                    _list.SetAllUserMigrationOption(Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.Local);
                    
                }
                else
                {
                    // When no list is found, an updater for the web is still created in
                    // _x64updater whichever side was asked for, and null is returned.
                    if (_x64updater != null)
                    {
                        _x64updater.Dispose();
                        _x64updater = null;
                    }
                    _x64updater = new SPMetadataRemoteUpdater(_web.GetUrl(), _web.GetUserName(), requestManager, _web.GetWebMode());
                    _web.RequestManager.SetConnectionType(Pelvera.SharePoint.Remoting.ConnectionType.ConectedThroughProduct);
                    _list = null;
                }
                return _list;
            }
            catch (RequestManagerException reqEx)
            {
                // Unlike the other two catch blocks, this one does not log. It marks the action as
                // failed with result -1 and the error status, and sets the remarks from the most
                // specific message it has.
                System.Web.Services.Protocols.SoapException _soapException = null;
                errorMessage = reqEx.Message;
                _actionResult = -1;
                _actionStatus = XPlicaListManagement15.CoreResources.MessageResourceStrings.ErrorStatus;
                if (reqEx.InnerException != null)
                {
                    // The type comparison is exact, so an exception derived from SoapException
                    // goes to the else branch and uses its plain message instead of the detail
                    // text.
                    if (typeof(System.Web.Services.Protocols.SoapException).Equals(reqEx.InnerException.GetType()))
                    {
                        _soapException = (System.Web.Services.Protocols.SoapException)reqEx.InnerException;
                        _actionRemarks = _soapException.Detail.InnerText;
                        // Falls back to the inner exception's message when the SOAP detail holds
                        // no text.
                        if (string.IsNullOrEmpty(_actionRemarks))
                        {
                            _actionRemarks = reqEx.InnerException.Message;
                        }
                    }
                    else
                    {
                        _actionRemarks = reqEx.InnerException.Message;
                    }
                    _soapException = null;
                }
                else if (reqEx.Message != null)
                {
                    _actionRemarks = reqEx.Message;
                }

            }
            catch (System.Web.Services.Protocols.SoapException ex)
            {
                errorMessage = ex.Message;
                // Uses the SOAP detail text when there is a detail element, otherwise the
                // exception message.
                _actionRemarks = ex.Detail != null ? ex.Detail.InnerText : ex.Message;

                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resources.MessageResourceStrings.WarningText, XPlicaListManagement15.Resources.MessageResourceStrings.ErrorWhileGettingListInstance, new object[] { url, _actionRemarks, ex.Message });
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                _actionRemarks = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resources.MessageResourceStrings.WarningText, XPlicaListManagement15.Resources.MessageResourceStrings.ErrorWhileGettingListInstance, new object[] { url, ex.Message });
            }
            finally
            {
                if (_web != null)
                {
                    _web.Dispose();
                    _web = null;
                }
            }
            // Reached only after one of the catch blocks has run.
            return null;
        }


        /// <summary>
        /// Asks the request manager's object resolver what the url points to. objectType is preset
        /// to List before the call and comes back as the resolver leaves it. On any exception the
        /// remarks are set, the error is logged and null is returned.
        /// </summary>
        private object GetObject(string url, RequestManager requestManager, ref RemoteObjectType objectType)
        {

            object result = null;
            try
            {
                objectType = RemoteObjectType.List;
                result = requestManager.GetObjectResolver().GetObject(url,
                    ref objectType);
            }
            catch (System.Web.Services.Protocols.SoapException ex)
            {
                _actionRemarks = ex.Detail != null ? ex.Detail.InnerText : ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resources.MessageResourceStrings.WarningText, XPlicaListManagement15.Resources.MessageResourceStrings.ErrorWhileGettingObject, new object[] { url, _actionRemarks, ex.Message });
            }
            catch (Exception ex)
            {
                _actionRemarks = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resources.MessageResourceStrings.WarningText, XPlicaListManagement15.Resources.MessageResourceStrings.ErrorWhileGettingObject, new object[] { url, ex.Message });
            }
            return result;
        }

        #endregion SharePoint Assemblies Wrapping 

        /// <summary>
        /// Responsible to cache the source, destination and target template list details
        /// </summary>
        /// <param name="targetWeb">SBA Web web object containing list details</param>
      
        private void CacheList(SPWeb targetWeb, bool isSiteLevelMigration)
        {
            // Does nothing unless both lists have been resolved, so an earlier _listCache and the
            // action urls stay as they were.
            if (_sourceList != null && _destinationList != null)
            {
                // The previous cache is disposed before being replaced, so only one
                // ListDetailsCache is held at a time.
                if (_listCache != null)
                {
                    _listCache.Dispose();
                    _listCache = null;
                }
                // The source and destination base urls and the source list id are kept for the
                // action records written while items are processed.
                _actionSourceBaseURL = _sourceList.GetUrl();
                _actionDestinationBaseURL = _destinationList.GetUrl();
                _actionSorceItemID = _sourceList.GetId().ToString();

                // The cache takes the current _metadataColumns and _x64updater, so the metadata
                // table read and both GetList calls have to run before this.
                _listCache = new ListDetailsCache(_sourceList,
                           _destinationList,
                           _taskSettings,
                           _metadataColumns, _x64updater,
                       false, 
                           targetWeb, this,isSiteLevelMigration);
                try
                {
                    // A failure while updating choice fields is logged and caching goes on.
                    UpdateChoicesFields(_listCache, _destinationCredentials,true); 
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.awv(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aww(), new object[] { XPlicaListManagement15.CoreResources.MessageResourceStrings.ChoiceFieldCreatingErrorTracingKey, ex.Message});
                }
                // The library metadata lookup is rebuilt when SharePoint column export is switched
                // on or when the cache found source library metadata columns.
                if (_taskSettings.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.DoNotExport || _listCache.SourceLibraryMetadataColumns.Count > 0)
                {
                    if (_copylibraryMetadataTable != null)
                    {
                        _copylibraryMetadataTable.Clear();
                        _copylibraryMetadataTable = null;
                    }
                    try
                    {
                    _copylibraryMetadataTable = new Dictionary<string, LibraryMetadataColumn>();
                    foreach (KeyValuePair<MetadataField,LibraryMetadataColumn> _metadata in _listCache.SourceLibraryMetadataColumns)
                    {
                        // Keyed by field title. Dictionary.Add throws on a repeated title; the
                        // catch logs it and the dictionary keeps the entries added before the
                        // repeat.
                        _copylibraryMetadataTable.Add(((XPlicaField)_metadata.Key).GetTitle(),_metadata.Value);
                    }
                    
                }
                    catch (Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.mh(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aww(), new object[] { XPlicaListManagement15.CoreResources.MessageResourceStrings.ExternalMetadataLibraryMetadata, ex.Message }); }
                }

                // Has to follow the cache creation, because DoesIncludeAdvancedColumnImport reads
                // _listCache.AllFields.
                PerformOverwriteCheckInRequirementCheck();

                PerformLocalCaching();
            }
        }

        /// <summary>
        /// Indicates whether task should continue to process
        /// </summary>
        /// <returns>True if task should continue to process, otherwise false</returns>
        private bool CanProceed
        {
            get
            {
                // When the task type does not contain the marker string, CanContinueExport must
                // also hold. Otherwise the evaluation allowance and the absence of cancellation
                // are enough.
                if (!_taskSettings.TaskType.Contains(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.yi()))
                {
                    return EvalRestrictor.CanAllowFileImport
                            && CanContinueExport && !IsTaskCancelled;
                }
                else
                    return EvalRestrictor.CanAllowFileImport
                            && !IsTaskCancelled;
            }
        }

        /// <summary>
        /// Indicates whether version can proceed with list version options.
        /// version migrations require the version history must be enabled as at target
        /// list. This method created to align correct logging
        /// </summary>
        /// <param name="versionCount">Version count of an item</param>
        /// <returns>True if version options can be selected otherwise false.</returns>
        private bool CanAllowToMigrateVersions(int versionCount)
        {
            // An item with zero or one version is always allowed. For example, versionCount 3 with
            // versioning off on the destination list gives false.
            return versionCount <= 1 || _destinationList.CanVersion();
        }

        /// <summary>
        /// Modifies the system properties in the destination library to match to the source library
        /// </summary>
        private void ModifyFieldProperties()
        {
            // For each destination field, the destination list's field found by that field's title
            // as internal name (held in _sourceField) receives the XML attributes of the source
            // list's field with the same internal name. Any exception ends the whole pass.
            try
            {
                // Attribute names in this list are never copied, whatever the SharePoint version.
                List<string> attributesToBeAvoided = new List<string>();
                bool excludeFieldModification = false;
                attributesToBeAvoided.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aiw());
                attributesToBeAvoided.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.pg());
                attributesToBeAvoided.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.agt());
                attributesToBeAvoided.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.awp());
                attributesToBeAvoided.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.awq());
                attributesToBeAvoided.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.qd());
                attributesToBeAvoided.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.awr());
                attributesToBeAvoided.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aws());
                attributesToBeAvoided.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.nv());


                // The fields are materialised into a list first, so the loop walks a fixed
                // snapshot while fields are being committed.
                foreach (XPlicaField _destinationField in _destinationList.GetFields().Cast<XPlicaField>().ToList())
                {

                    bool recordChanges = false;
                    XPlicaField _sourceField = _destinationList.GetFields()
                        .GetByInternalName(_destinationField.GetTitle());

                    // Read-only fields and fields with no counterpart in the source list are left
                    // unchanged.
                    if (!_sourceField.IsReadOnly && _sourceList.GetFields().GetByInternalName(_destinationField.GetTitle()) != null)
                    {
                        XPlicaField _oSrcField = _sourceList.GetFields()
                           .GetByInternalName(_destinationField.GetTitle());

                        //For each attribute found in the source field
                        foreach (XmlAttribute sourceAttribute in _oSrcField.GetResultantXml().Attributes)
                        {
                            excludeFieldModification = false;

                            if (!attributesToBeAvoided.Contains(sourceAttribute.Name))
                            {
                                // Only for a SharePoint 2003 source. One attribute is excluded for
                                // every field, and a second attribute is excluded for four named
                                // fields, and for two further named fields only when the source
                                // list template type is 106.
                                if (_sourceList.GetParentWeb().GetWebMode().GetSharePointVersion() == SPVersionFamily.SharePoint2003)
                                {
                                    if (
                                    (
                                    (
                                    string.Equals(_oSrcField.GetTitle(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.acm(), StringComparison.InvariantCultureIgnoreCase)
                                    ||
                                    string.Equals(_oSrcField.GetTitle(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.acn(), StringComparison.InvariantCultureIgnoreCase)
                                    ||
                                    string.Equals(_oSrcField.GetTitle(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.acj(), StringComparison.InvariantCultureIgnoreCase)
                                    ||
                                    string.Equals(_oSrcField.GetTitle(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ack(), StringComparison.InvariantCultureIgnoreCase)
                                    ||
                                    (
                                    (
                                    string.Equals(_oSrcField.GetTitle(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.afq(), StringComparison.InvariantCultureIgnoreCase)
                                    ||
                                    string.Equals(_oSrcField.GetTitle(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.afr(), StringComparison.InvariantCultureIgnoreCase)
                                    )
                                    &&
                                   _sourceList.GetListTemplatetype() == 106
                                    )
                                   )
                                   &&
                                    string.Equals(sourceAttribute.Name, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.agq(), StringComparison.InvariantCultureIgnoreCase) // type name
                                   )
                                   ||
                                    string.Equals(sourceAttribute.Name, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.awt(), StringComparison.InvariantCultureIgnoreCase) //ID
                                    )
                                    {
                                        excludeFieldModification = true;
                                    }
                                    else 
                                    {
                                        excludeFieldModification = false;
                                    }
                                }
                                if (!excludeFieldModification)
                                {
                                    // An existing attribute is overwritten only when its value
                                    // differs without regard to case, so "abc" against "ABC" is
                                    // not copied. A missing attribute is added.
                                    if (_sourceField.GetResultantXml().HasAttribute(sourceAttribute.Name))
                                    {
                                        if (!string.Equals(_sourceField.GetResultantXml().Attributes[sourceAttribute.Name].Value, sourceAttribute.Value, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            _sourceField.GetResultantXml().Attributes[sourceAttribute.Name].Value = sourceAttribute.Value;
                                            recordChanges = true;
                                        }
                                    }
                                    else
                                    {
                                        _sourceField.AddXmlAttribute(sourceAttribute.Name, sourceAttribute.Value);
                                        recordChanges = true;
                                    }
                                }
                            }
                        }
                    }

                    // Each changed field is committed once, after all of its attributes have been
                    // compared.
                    if (recordChanges)
                    {
                        _sourceField.CommitChanges();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.mh(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.awu(), ex.Message);
            }
        }

        /// <summary>
        /// Modifies the list settings of the destination list to match the source
        /// list.
        /// </summary>
        /// <param name="sourceList">Source list object</param>
        /// <param name="targetList">Target list object</param>
        private void ModifyListSettings(SPList sourceList, SPList targetList)
        {
            try
            {
                // Opens a client object model context on the target list's parent web. The using
                // block disposes the context whether or not the update succeeds.
                using (ClientContext _clientContext = targetList.GetParentWeb().RequestManager.GetClientContext(Convert.ToString(targetList.GetParentWeb().GetUrl())))
                {
                    _clientContext.Load(_clientContext.Web);
                    Microsoft.SharePoint.Client.List _list = _clientContext.Web.Lists.GetById(targetList.GetId());
                    // The first query loads the web and the list by id before any property is set
                    // on the list.
                    _clientContext.ExecuteQuery();
                    // Versioning, minor versions, content approval, folder creation and forced
                    // checkout are copied from the source list.
                    _list.EnableVersioning = sourceList.CanVersion();
                    _list.EnableMinorVersions = sourceList.CanMinorVersion();
                    _list.EnableModeration = sourceList.CanModerate();
                    _list.EnableFolderCreation = sourceList.CanCreateFolder();
                    _list.ForceCheckout = sourceList.CanForceCheckOut();
                    try
                    {
                        // An update failure is logged under its own message, apart from failures
                        // while connecting or loading.
                        _list.Update();
                        _clientContext.ExecuteQuery();
                    }
                    catch (Exception e)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.mh(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.awn(), e.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.mh(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.awo(), ex.Message);
            }
        }

        /// <summary>
        /// Gets the size of the document in KB
        /// </summary>
        /// <param name="sizeInBytes">Size in bytes</param>
        /// <returns>Size in KB</returns>
        private double GetSizeFromBytesToKB(double sizeInBytes)
        {
            // Zero or negative input gives 0, and anything from just above 0 to 1024 bytes gives
            // 1. Larger sizes use Math.Round, which rounds halves to even: 1536 bytes gives 2, and
            // 2560 bytes (2.5) also gives 2.
            if (sizeInBytes > 0)
            {
                if (sizeInBytes <= 1024)
                    return 1;
                else
                    return Math.Round(sizeInBytes / 1024);
            }
            else
                return 0;
        }

        /// <summary>
        /// Determines whether at least on of the condition meet for check-in/check-out the file.
        /// -> Metadata Promotion
        /// -> SharePoint column export
        /// -> excel overwrite and append
        /// -> content type migration
        /// -> Different site collection name
        /// -> Advanced columns
        /// </summary>
        private void PerformOverwriteCheckInRequirementCheck()
        {
            // Reset first, then worked out again from the current settings and lists on every
            // call.
            _doesOverwriteCheckInRequire = false;

            // IsDifferentSiteCollection also writes _isDifferentSiteCollection itself. It always
            // runs, before the short-circuit expression below.
            _isDifferentSiteCollection = IsDifferentSiteCollection();

            // Any one condition is enough. SharePoint column export options other than
            // ExportAllUserDefined count, and so does any loaded external metadata table. The
            // advanced column scan runs only when everything before it is false.
            _doesOverwriteCheckInRequire =
                _taskSettings.Metadata.DoNotAllowMetadataPromotion 
                || _taskSettings.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.ExportAllUserDefined 
                || _taskSettings.Metadata.OverrideSharePointColumns 
                || _columnMappingSettings.MetadataSettings.FileContentTypeOption != ContentTypeOptions.DoNotImport 
                || _metadataTable != null 
                || _isDifferentSiteCollection
                || DoesIncludeAdvancedColumnImport();
        }

        /// <summary>
        /// Determines where the given site URL's site collection is different
        /// </summary>
        /// <returns>True if different, otherwise false</returns>
        private bool IsDifferentSiteCollection()
        {
            // Each top-site url is refreshed only for a list that is set. Otherwise the url stored
            // in the field from an earlier call is compared. Two null urls compare equal, giving
            // false.
            _isDifferentSiteCollection = false;
            try
            {
                if (_sourceList != null)
                {
                    _sourceTopSiteUrl = _sourceList.GetParentWeb().GetTopSite().GetUrl();
                }
                if (_destinationList != null)
                {
                    _destinationTopSiteUrl = _destinationList.GetParentWeb().GetTopSite().GetUrl();
                }
                // A case-insensitive comparison, so top sites that differ only in letter case
                // count as the same site collection.
                _isDifferentSiteCollection = !string.Equals(_sourceTopSiteUrl, _destinationTopSiteUrl, StringComparison.InvariantCultureIgnoreCase);

            }
            catch (Exception ex)
            {
                // After an exception the result stays false, as set at the start.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resources.MessageResourceStrings.InternalErrorText, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.awm(), ex.Message);

            }
            return _isDifferentSiteCollection;
        }


        /// <summary>
        /// This function is to verify whether or not the mapping contains any advanced column operation
        /// </summary>
        /// <returns></returns>
        private bool DoesIncludeAdvancedColumnImport()
        {
            // Returns true at the first cached field whose title or source starts with the marker
            // prefix, ignoring case. A null _listCache or any other exception is logged and gives
            // false.
            bool _includeAdvColOperation = false;
            try
            {
                foreach (XPlicaField _field in _listCache.AllFields.Values)
                {
                    if (_field.GetTitleOrSource().StartsWith(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.awk(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        _includeAdvColOperation = true;
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                _includeAdvColOperation = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resources.MessageResourceStrings.InternalErrorText, XPlicaListManagement15.Resources.MessageResourceStrings.ErrorWhileLoadingAdvancedMappings, ex.Message);

            }
            return _includeAdvColOperation;

        }

        /// <summary>
        /// Updates the runner UI for each local caching field of the cache and downloads its data
        /// into _taskRunUpdationPath. A failure for one field is logged with the field and
        /// destination list url, and the loop goes on to the next field.
        /// </summary>
        void PerformLocalCaching()
        {
            try
            {
                if(_listCache != null)
                {
                   foreach(XPlicaField _field in _listCache.LocalCachingFields)
                   {
                       try
                       {
                           // The action fields are set before UpdateRunnerUI so the progress
                           // display names the field and the target path.
                           _actionName = "Performing local cache handling";
                           _actionSource = _field.GetTitle();
                           _actionDestination = _taskRunUpdationPath;
                           UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                           _field.DownloadLocalFieldCacheData(_taskRunUpdationPath);
                       }
                       catch (Exception ex)
                       {
                           ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resources.MessageResourceStrings.InternalErrorText, XPlicaListManagement15.Resources.MessageResourceStrings.ErrorLoadingLocalCachingRecords, new object[] { _field.GetTitleOrSource(), _destinationList.GetUrl(), ex.Message });
                       }
                   }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resources.MessageResourceStrings.InternalErrorText, XPlicaListManagement15.Resources.MessageResourceStrings.ErrorLoadingLocalCachingRecords, ex.Message);
            }
        }

        /// <summary>
        /// Gets a collection of metadata columns that could not be resolved from the destination
        /// if any
        /// </summary>
        public List<XPlicaField> UnresolvedSiteColumns
        {
            get
            {
                // Returns the field itself, so callers share and can change the same list
                // instance.
                return _unresolvedSiteColumns;
            }
        }

        /// <summary>
        /// Gets a collection of web part details found on the web page
        /// </summary>
        public List<WebPartManager> WebPartDetails
        {
            get
            {
                // Returns the field itself, not a copy.
                return _webPartDetails;
            }
        }

        /// <summary>
        /// Determines whether the source documents are a Microsoft Office document
        /// </summary>
        private bool IsOfficeDocument
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// Append given remarks as -,- seperated to the source remarks
        /// </summary>
        /// <param name="sourceRemarks">Current action remarks</param>
        /// <param name="newRemarks">New remarks</param>
        /// <returns>Appended remarks</returns>
        private string AppendActionString(string sourceRemarks, string newRemarks)
        {
            string _tempString = sourceRemarks;
            // A separator is added only when sourceRemarks is non-empty and does not already end
            // with the given suffix. sourceRemarks must not be null, because only the empty string
            // skips the EndsWith call.
            if (_tempString != string.Empty && !_tempString.EndsWith(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aad()))
            {
                _tempString += Pelvera.XPlica.Exporting.XPlicaListManagement15.br.adt();
            }
            _tempString += newRemarks;
            return _tempString;
        }

        /// <summary>
        /// Replaces %20 to proper characters such as space.
        /// %20 found in url's and alternate urls
        /// </summary>
        /// <remarks>
        /// URL's are can be encoded using Uri.EscapeDataString(string value). This method takes care of doing the conversion back
        /// to human readable characters
        /// </remarks>
        /// <param name="url">Url to unescape.</param>
        /// <returns>Unescaped string</returns>
        private string UnescapeDataString(string url)
        {
            string _resultantString = string.Empty;
            // Trailing '/' and '\' characters are removed before decoding. A null url throws here,
            // outside the try block.
            url = url.TrimEnd('/', '\\');

            try
            {
                // Turns escape sequences back into characters, for example "My%20Docs" becomes "My
                // Docs". Backslashes are left as they are on this path.
                _resultantString = Uri.UnescapeDataString(url);
            }
            catch(Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resources.MessageResourceStrings.InternalErrorText, XPlicaListManagement15.Resources.MessageResourceStrings.ErrorEscapingUrl, new object[] { url, ex.Message });
                try
                {
                    // The fallback uses form url decoding, which also turns '+' into a space, and
                    // then converts backslashes to forward slashes. If it also fails, the result
                    // is the empty string.
                    _resultantString = System.Web.HttpUtility.UrlDecode(url);
                    _resultantString = _resultantString.Replace('\\', '/');
                }
                catch (Exception) { _resultantString = string.Empty; }
            }

            return _resultantString;
        }

        /// <summary>
        /// Gets the domain\username or username found in the given credentials.
        /// </summary>
        /// <param name="credentials"><see cref="ICredentials"/> object.</param>
        /// <returns>Domain\UserName</returns>
        private string GetDomainUserName(ICredentials credentials)
        {
            // Starts from the current Windows domain and user name, joined by the separator
            // string. This is returned when credentials are null or carry no user name.
            string _domainName = Environment.UserDomainName + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.abl() + Environment.UserName;
            try
            {
                if (credentials != null)
                {
                    // A credentials object that is not a NetworkCredential throws on this cast.
                    // The catch logs it and the Windows default is returned.
                    NetworkCredential _networkCredentials = (NetworkCredential)credentials;
                    if (!string.IsNullOrEmpty(_networkCredentials.Domain) && !string.IsNullOrEmpty(_networkCredentials.UserName))
                    {
                        // Domain and user are joined only when both are non-empty. With only a
                        // user name, for example an empty Domain and UserName "u1", the result is
                        // just "u1".
                        _domainName = _networkCredentials.Domain + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.abl() + _networkCredentials.UserName;
                    }
                    else if (!string.IsNullOrEmpty(_networkCredentials.UserName))
                    {
                        _domainName = _networkCredentials.UserName;
                    }
                }
            }
            catch (Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resources.MessageResourceStrings.InternalErrorText, XPlicaListManagement15.Resources.MessageResourceStrings.ErrorGettingCurrentUser, ex.Message); }
            return _domainName;
        }


        #endregion "Class Members"

    }
}
