/*
 * Finds the destination counterpart of a source sub-web, sub-area or list under a destination
 * parent, deleting and recreating it or creating it when the task options and activity log call
 * for that. GetAssociateDestinationWeb looks up the sub-web by name, may delete it on redo or
 * replace, then resolves a template from the source and target template sets and creates the web.
 * It records each outcome in the shared _action* fields, and on success and on delete failures
 * reports it through TrackImportProcess. Getweb opens a web by URL and rebuilds _x64updater, which
 * the creation and list steps read. GetAssociateDestinationList prepares the list export, may
 * delete the existing list, and creates one when it is missing, leaving the result in
 * _destinationList. GetAssociateDestinationArea matches sub-areas by name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using Pelvera.SharePoint.CmdLineParser;
using Pelvera.SharePoint.DataProviders;
using Pelvera.SharePoint.DataProviders.BusinessObjects;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.UI;
using Pelvera.XPlica.Reporting.ExcelReporting;
using Pelvera.XPlica.Exporting.Data;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Logging;
using Pelvera.XPlica.Exporting.Reporting;
using Pelvera.XPlica.Exporting.ProcessManagement;
using Pelvera.XPlica.Exporting.Properties;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.DMS.Exceptions;
using Pelvera.DMS;
using Pelvera.DMS.Logging;
using Pelvera.DMS.Utilities;
using Pelvera.Windows.Application.Logging;
using System.Security.Cryptography;
using Pelvera.XPlica.Versions;
using Pelvera.Reporting;
using Pelvera.XPlica.Diagnostics;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using SiteCreationDetails = Pelvera.XPlica.Exporting.XPlicaListManagement12.SiteCreationDetails;
using Pelvera.XPlica.Reporting.ExcelReporting12;
using Pelvera.XPlica.Exporting.Reports;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using System.Timers;
using System.Security.Permissions;
using System.Web.Services.Protocols;
using LicenseManager = Pelvera.XPlica.Exporting.LicenseManager;
using ErrorLogger = Pelvera.Windows.Application.Logging.ErrorLog;
using ListItem = Pelvera.SharePoint.Remoting.SPListItem;
using Web = Pelvera.SharePoint.Remoting.SPWeb;
using List = RemoteSiteModel.SiteList;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Returns the matching destination web, or null when it is absent, cannot be deleted or
        /// cannot be created. doesWebCreated turns true as soon as the creation branch is entered,
        /// even if creation later fails. Exceptions are logged and swallowed, so the caller
        /// receives whatever reference was held at that point.
        /// </summary>
        private Web GetAssociateDestinationWeb(Web sourceSubWeb, Web destinationWeb, string siteTemplateName, bool doesRootWebNewlyCreated, out bool doesWebCreated)
        {
            Web associateDestinationWeb = null;
            bool siteCreationStatus = false;
            // Reset on each call: export is allowed unless the reimport check below finds an
            // earlier successful entry for this web.
            _isElligleForWebExport = true;
            doesWebCreated = false;
            bool isWebDeleted = false;
            try
            {
                // On reimport, an activity row whose source equals this web's URL and whose result
                // is success blocks creation. An existing web can still be found and returned, but
                // a missing one is not created.
                if (this._isTaskReimport)
                {
                    DataRow[] activityRow = this._taskSettings.GetReimportActivityRow(sourceSubWeb.Url, this._sourceIndex.ToString(), LoggingConstants.Ex);

                    // Only the first matching activity row is consulted.
                    if (activityRow.Length != 0)
                    {
                        DataRow dr = activityRow[0];

                        if (dr[LoggingConstants.SourceName].ToString() == sourceSubWeb.Url && dr[LoggingConstants.Fresult].ToString() == LoggingConstants.Resultsucess)
                        {
                            _isElligleForWebExport = false;
                        }
                    }
                }
                try
                {
                    // When the caller reports the root web as newly created, the lookup is
                    // skipped. associateDestinationWeb stays null, which leads straight to the
                    // creation branch.
                    if (!doesRootWebNewlyCreated)
                    {
                        associateDestinationWeb = destinationWeb.GetWeb(sourceSubWeb.Name);
                    }

                }
                catch (Exception ex)
                {
                    // A lookup failure is only logged; the web is then treated as absent and
                    // creation is attempted below.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.MMProductName, "GetAssociateDestinationWeb", ex.Message);
                }
                // Redo path: an existing web is deleted only if the activity row for _actionSource
                // shows success. That row is keyed by _actionSource rather than by this web's URL.
                if (associateDestinationWeb != null && this._isRedo)
                {
                    DataRow[] activityRow = this._taskSettings.GetReimportActivityRow(_actionSource, this._sourceIndex.ToString(), LoggingConstants.Ex);
                    if (activityRow != null)
                    {
                        DataRow dr = activityRow[0];
                        if (dr[LoggingConstants.SourceName].ToString() == _actionSource && dr[LoggingConstants.Fresult].ToString() == LoggingConstants.Resultsucess)
                        {
                            _isElligleForWebDelete = true;
                        }
                    }
                    if (_isElligleForWebDelete)
                    {
                        // A successful delete clears the reference so the creation branch below
                        // runs, and isWebDeleted later selects the deleted-and-recreated status.
                        if (associateDestinationWeb.Delete())
                        {
                            associateDestinationWeb = null;
                            isWebDeleted = true;
                        }
                        else
                        {
                            
                            // A failed delete is recorded as an error, counted in _entryWebErrors
                            // and tracked, and null is returned so nothing is created over the web
                            // that still exists.
                            _actionResult = -1;
                            _actionStatus = Resources.MMListError;
                            _actionRemarks = Resources.Rem_CannotDelete_List;
                            _entryWebErrors++;
                            TrackImportProcess();
                            return null;
                        }
                    }
                }
                else if (this._taskSettings.SiteOptions.ReplaceAvailableSite && associateDestinationWeb != null)

                {
                    // Replace-site option outside redo: any existing web is deleted and recreated,
                    // with the same failure handling as the redo branch.
                    if (associateDestinationWeb.Delete())
                    {
                        associateDestinationWeb = null;
                        isWebDeleted = true;

                    }
                    else
                    {
                        
                        _actionResult = -1;
                        _actionStatus = Resources.MMListError;
                        _actionRemarks = Resources.Rem_CannotDelete_List;
                        _entryWebErrors++;
                        TrackImportProcess();
                        return null;
                    }

                }
                // Creation path, reached when no web was found or after a successful delete.
                if (associateDestinationWeb == null)
                {
                    // Creation needs a 2010-or-later destination, or a 2007 destination whose
                    // _x64updater exists and can update system metadata. Otherwise null is
                    // returned and no status is tracked.
                    if ((this._x64updater != null && this._x64updater.CanUpdateSystemMetadata && destinationWeb.RequestManager.CurrentSite.VersionNumber == SPVersionFamily.SP2007) || destinationWeb.RequestManager.CurrentSite.VersionNumber >= SPVersionFamily.SP2010)
                    {
                        if (_isElligleForWebExport)
                        {

                            // siteCreationDetails is only filled and used once a template has been
                            // resolved (siteCreationStatus true).
                            SiteCreationDetails siteCreationDetails = new SiteCreationDetails();
                            doesWebCreated = true;
                            string url = string.Empty;
                            string template = string.Empty;
                            // The new URL segment is the text after the last occurrence of the
                            // br.ϊ() value in the source URL. If that text contains the br.agm()
                            // value, the source web's Name is used instead.
                            url = sourceSubWeb.Url.Substring(sourceSubWeb.Url.LastIndexOf(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ϊ()) + 1);
                            if (url.Contains(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.agm()))
                            {

                                url = sourceSubWeb.Name;


                            }
                            if (sourceSubWeb.RequestManager.CurrentSite.VersionNumber >= SPVersionFamily.SP2007)
                            {
                                // webTemplate stays empty when neither branch fills it, for
                                // example when the source-side updater cannot update metadata. In
                                // that case siteTemplateName keeps the value passed in.
                                string webTemplate = string.Empty;
                                if (sourceSubWeb.RequestManager.CurrentSite.VersionNumber < SPVersionFamily.SP2013)
                                {
                                    // Sources before 2013 read their template through a new
                                    // source-side SPMetadataRemoteUpdater stored in
                                    // _x64updaterSource. The later branch reads the WebTemplate
                                    // property, gated on _sourceWeb's version.
                                    _x64updaterSource = new SPMetadataRemoteUpdater(sourceSubWeb.Url, sourceSubWeb.ThemeUrl, sourceSubWeb.RequestManager, sourceSubWeb.RequestManager.CurrentSite);
                                    if (_x64updaterSource != null && _x64updaterSource.CanUpdateSystemMetadata)
                                    {

                                        string code = string.Empty;
                                        webTemplate = _x64updaterSource.GetWebTemplate(sourceSubWeb.Url, out code);
                                    }

                                }
                                else if (_sourceWeb.RequestManager.CurrentSite.VersionNumber > SPVersionFamily.SP2010)
                                {
                                    webTemplate = sourceSubWeb.WebTemplate;

                                }
                                // The discovered template replaces siteTemplateName only when
                                // _sourceWebTemplates holds a case-insensitive name match.
                                if (webTemplate != string.Empty && _sourceWebTemplates != null)
                                {
                                    var OriginalWebTemplate = from temp in _sourceWebTemplates.Cast<WebTemplate>()
                                                              where string.Equals(temp.Name, webTemplate, StringComparison.InvariantCultureIgnoreCase)
                                                              select temp;
                                    if (OriginalWebTemplate.Any())
                                    {
                                        // The casing stored in the source template set is used,
                                        // not the casing reported by the source web.
                                        siteTemplateName = OriginalWebTemplate.First().Name;
                                    }
                                }



                            }
                            // MapSiteTemplate may remap the name for this source URL. An empty
                            // result falls back to the task-wide _siteTemplateName.
                            siteTemplateName = MapSiteTemplate(sourceSubWeb.Url, siteTemplateName);
                            if (siteTemplateName == string.Empty)
                            {
                                siteTemplateName = _siteTemplateName;
                            }
                            // The chosen name is used directly only if _targetWebTemplates
                            // contains it, ignoring case; for example, "TeamA" matches a target
                            // template named "teama", and the target's spelling becomes template.
                            var temptemplateid = from temp in _targetWebTemplates.Cast<WebTemplate>()
                                                 where string.Equals(temp.Name, siteTemplateName, StringComparison.InvariantCultureIgnoreCase)
                                                 select temp;
                            if (temptemplateid.Any())
                            {
                                template = temptemplateid.First().Name;
                                siteCreationStatus = true;
                            }

                            else if (sourceSubWeb.RequestManager.CurrentSite.VersionNumber == SPVersionFamily.SP2007 || sourceSubWeb.RequestManager.CurrentSite.VersionNumber == SPVersionFamily.SP2010)
                            {
                                // Fallback for 2007 and 2010 sources with no target match: the
                                // template name comes from the source-side updater. If that
                                // updater cannot update metadata, an error is recorded and
                                // siteCreationStatus stays false.
                                this._x64updaterSource = new SPMetadataRemoteUpdater(sourceSubWeb.Url, sourceSubWeb.ThemeUrl, sourceSubWeb.RequestManager, sourceSubWeb.RequestManager.CurrentSite);
                                if (_x64updaterSource != null && _x64updaterSource.CanUpdateSystemMetadata)
                                {
                                    string code = string.Empty;
                                    template = _x64updaterSource.GetWebTemplate(sourceSubWeb.Url, out code);
                                    siteCreationStatus = true;
                                }
                                else
                                {
                                    _actionResult = -1;
                                    _actionSource = sourceSubWeb.Url;
                                    _actionSourceBaseURL = sourceSubWeb.Url;
                                    _actionSourceItemName = "";
                                    _actionSourceFileVersion = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ns();
                                    _actionDestination = "";
                                    _actionDestinationItemName = "";
                                    _actionDestinationFileVersion = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ns();
                                    _actionDestinationBaseURL = destinationWeb.Url;
                                    _actionSorceItemID = sourceSubWeb.ID.ToString();
                                    _actionStatus = Resources.MMListError;
                                    _actionStatusIndex = -1;
                                    // Remark choice: 2007 sources get the _WSS remarks and 2010
                                    // sources the _SPS ones. Replication and XSSI generation tasks
                                    // use the plain variant; every other task type uses the _Migr
                                    // variant.
                                    if (sourceSubWeb.RequestManager.CurrentSite.VersionNumber == SPVersionFamily.SP2007)
                                    {
                                        if (_taskSettings.TaskType == Resources.Replication || _taskSettings.TaskType == Resources.XSSIGenaration)
                                        {
                                            _actionRemarks = Resources.TemplCanNotBeResolvedRemrmak_WSS;
                                        }
                                        else
                                        {
                                            _actionRemarks = Resources.TemplCanNotBeResolvedRemrmak_WSS_Migr;
                                        }

                                    }
                                    else if (_taskSettings.TaskType == Resources.Replication || _taskSettings.TaskType == Resources.XSSIGenaration)
                                    {
                                        _actionRemarks = Resources.TemplCanNotBeResolvedRemrmak_SPS;
                                    }
                                    else
                                    {
                                        _actionRemarks = Resources.TemplCanNotBeResolvedRemrmak_SPS_Migr;
                                    }
                                }
                            }
                            else if (sourceSubWeb.RequestManager.CurrentSite.VersionNumber > SPVersionFamily.SP2010)
                            {

                                // Sources newer than 2010 fall back to their own WebTemplate
                                // unchanged, even though no target template matched it.
                                template = sourceSubWeb.WebTemplate;
                                siteCreationStatus = true;
                            }
                            if (siteCreationStatus)
                            {
                                // Name, description, language and unique-permission setting are
                                // copied from the source web; quick launch is always turned off
                                // for the new web.
                                siteCreationDetails.SiteUrl = url;
                                siteCreationDetails.Language = sourceSubWeb.Language;
                                siteCreationDetails.SiteDescription = sourceSubWeb.Description; ;
                                siteCreationDetails.SiteName = sourceSubWeb.Name;

                                siteCreationDetails.Template = template;
                                siteCreationDetails.QuickLaunchEnabled = false;
                                siteCreationDetails.UniquePermissions = sourceSubWeb.UniquePermissions;
                                string createdWebUrl = string.Empty;
                                string creationError = string.Empty;


                                // Destinations newer than 2007 are created through
                                // destinationWeb.CreateWeb, with optional sample-web, theme and
                                // master URLs. 2007 destinations go through _x64updater.CreateWeb
                                // with only the details object.
                                if (destinationWeb.RequestManager.CurrentSite.VersionNumber > SPVersionFamily.SP2007)
                                {
                                    // These stay null when the matching option is not Migrate, and
                                    // are passed to CreateWeb as null.
                                    string themeurl = null;
                                    string themecssurl = null;
                                    string themefonturl = null;
                                    string masterurl = null;
                                    string customMastersurl = null;
                                    string sampleUrl = "";
                                    if (_taskSettings.WebPageOption.MasterPageOption == WebPageOptions.MasterPageOptions.Migrate)
                                    {


                                        // Master URLs are rewritten by replacing every occurrence
                                        // of the source web's server-relative path with the
                                        // destination path built from destinationWeb.Url and the
                                        // new segment. For example, with sa "/sites/a/sub" and da
                                        // "/sites/b/sub", "/sites/a/sub/m.master" becomes
                                        // "/sites/b/sub/m.master".
                                        Uri sourceUri = new Uri(sourceSubWeb.Url);
                                        string sa = sourceUri.AbsolutePath;
                                        Uri DestinationUri = new Uri(destinationWeb.Url + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ϊ() + url);
                                        string da = DestinationUri.AbsolutePath;
                                        customMastersurl = sourceSubWeb.CustomMasterUrl.Replace(sa, da);
                                        masterurl = sourceSubWeb.MasterUrl.Replace(sa, da);

                                    }
                                    if (_taskSettings.WebPageOption.ThemeOption == WebPageOptions.ThemeOptions.Migrate)
                                    {

                                       
                                            // Each side's theme AbsolutePath is compared with the
                                            // br.ϊ() value, which selects one of four rewrites. If
                                            // both match, the source URLs are copied as they are;
                                            // if only the source matches, the destination path is
                                            // prefixed; if only the destination matches, the
                                            // source path is removed; if neither matches, the
                                            // source path is replaced by the destination path.
                                            Uri s = new Uri(sourceSubWeb.ThemeUrl);
                                            Uri sd = new Uri(destinationWeb.ThemeUrl);
                                            if(string.Equals(s.AbsolutePath, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ϊ(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(sd.AbsolutePath, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ϊ(), StringComparison.InvariantCultureIgnoreCase ))
                                            {
                                                themeurl = sourceSubWeb.ThemeUrl;
                                                themecssurl = sourceSubWeb.ThemeCssUrl;
                                                themefonturl = sourceSubWeb.FontSchemaURL;
                                            }
                                            else if (string.Equals(s.AbsolutePath, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ϊ(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                // In this branch empty source values stay empty
                                                // instead of becoming a bare destination path.
                                                if (string.IsNullOrEmpty(sourceSubWeb.ThemeUrl))
                                                    themeurl = "";
                                                else
                                                    themeurl = sd.AbsolutePath.Trim() + sourceSubWeb.ThemeUrl;
                                                if (string.IsNullOrEmpty(sourceSubWeb.ThemeCssUrl))
                                                    themecssurl = "";
                                                else
                                                    themecssurl = sd.AbsolutePath.Trim() + sourceSubWeb.ThemeCssUrl.Trim();
                                                if (string.IsNullOrEmpty(sourceSubWeb.FontSchemaURL))
                                                    themefonturl = "";
                                                else
                                                    themefonturl = sd.AbsolutePath.Trim() + sourceSubWeb.FontSchemaURL.Trim();
                                            }
                                            else if (string.Equals(sd.AbsolutePath, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ϊ(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                themeurl = sourceSubWeb.ThemeUrl.Replace(s.AbsolutePath, "");
                                                themecssurl = sourceSubWeb.ThemeCssUrl.Replace(s.AbsolutePath, "");
                                                themefonturl = sourceSubWeb.FontSchemaURL.Replace(s.AbsolutePath, "");
                                            }
                                            else
                                            {
                                                themeurl = sourceSubWeb.ThemeUrl.Replace(s.AbsolutePath, sd.AbsolutePath);
                                                themecssurl = sourceSubWeb.ThemeCssUrl.Replace(s.AbsolutePath, sd.AbsolutePath);
                                                themefonturl = sourceSubWeb.FontSchemaURL.Replace(s.AbsolutePath, sd.AbsolutePath);
                                            }
                                            
                                        




                                    }
                                    // The sample-web URL is rewritten only when it starts with the
                                    // br.ϊ() value and lies under the source web's path. Any other
                                    // value, including null or empty, is passed through unchanged.
                                    if (!string.IsNullOrEmpty(sourceSubWeb.WebTemplateSampleWebURL) && sourceSubWeb.WebTemplateSampleWebURL.StartsWith(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ϊ()))
                                    {
                                        sampleUrl = sourceSubWeb.WebTemplateSampleWebURL;
                                        Uri sourceUri = new Uri(sourceSubWeb.Url);
                                        string sa = sourceUri.AbsolutePath;
                                        if (sampleUrl.StartsWith(sa.Trim()))
                                        {
                                            Uri DestinationUri = new Uri(destinationWeb.Url + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ϊ() + url);
                                            string da = DestinationUri.AbsolutePath;
                                            sampleUrl = sampleUrl.Replace(sa, da);
                                        }


                                    }
                                    else
                                    {
                                        sampleUrl = sourceSubWeb.WebTemplateSampleWebURL;
                                    }
                                    // creationError is passed by ref and tested below; the success
                                    // branch runs only when it comes back as an empty string.
                                    createdWebUrl=destinationWeb.CreateWeb(siteCreationDetails.SiteName,siteCreationDetails.SiteDescription,siteCreationDetails.Template,siteCreationDetails.SiteUrl,siteCreationDetails.Language,siteCreationDetails.UniquePermissions,sampleUrl,themeurl,themecssurl,themefonturl,masterurl,customMastersurl, ref creationError);
                                }
                                else
                                {
                                    createdWebUrl = _x64updater.CreateWeb(destinationWeb.ID.ToString(), siteCreationDetails, out creationError);
                                }
                                if (!string.IsNullOrEmpty(creationError))
                                {
                                    this._x64updater = new SPMetadataRemoteUpdater(createdWebUrl, destinationWeb.ThemeUrl, this._destinationRequestManager, destinationWeb.RequestManager.CurrentSite);
                                }
                                // On success the new web is reopened by URL through Getweb, which
                                // also replaces _x64updater, and its URL is recorded as a created
                                // site.
                                if (creationError == string.Empty)
                                {
                                    this._destinationPath = createdWebUrl;
                                    associateDestinationWeb = Getweb(this._destinationPath, this._destinationRequestManager);
                                    // The Contains check keeps the created-sites list free of
                                    // duplicates when the same URL is created again after a
                                    // delete.
                                    if (!this._sitesCreatedByXPlica.Contains(associateDestinationWeb.Url))
                                    {
                                        this._sitesCreatedByXPlica.Add(associateDestinationWeb.Url);
                                    }
                                    // _actionResult 1 marks success for TrackImportProcess; the
                                    // failure branches in this method set it to -1.
                                    _actionResult = 1;
                                    _actionSource = sourceSubWeb.Url;
                                    _actionSourceBaseURL = sourceSubWeb.Url;
                                    _actionSourceItemName = "";
                                    _actionSourceFileVersion = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ns();
                                    _actionDestinationBaseURL = destinationWeb.Url;
                                    _actionDestination = associateDestinationWeb.Url;
                                    _actionDestinationItemName = "";
                                    _actionDestinationFileVersion = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ns();
                                    _actionSorceItemID = sourceSubWeb.ID.ToString();
                                    // isWebDeleted distinguishes a recreate from a first creation
                                    // in the tracked status.
                                    if (isWebDeleted)
                                    {
                                        _actionStatus = Resources.MMDeletedReCreated;
                                    }
                                    else
                                    {
                                        _actionStatus = Resources.MMCreated;
                                    }
                                    // Only a successful creation is counted and tracked here. The
                                    // failure branch below fills the _action* fields without
                                    // calling TrackImportProcess or changing a counter.
                                    _entryWebCompleted++;
                                    _actionStatusIndex = 1;
                                    TrackImportProcess();
                                }
                                else
                                {
                                    // Creation failed: creationError becomes the remark and
                                    // associateDestinationWeb stays null, so the method returns
                                    // null.
                                    _actionStatusIndex = -1;
                                    _actionResult = -1;
                                    _actionSourceItemName = "";
                                    _actionSourceBaseURL = sourceSubWeb.Url;
                                    _actionSourceFileVersion = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ns();
                                    _actionDestination = "";
                                    _actionDestinationBaseURL = destinationWeb.Url;
                                    _actionDestinationItemName = "";
                                    _actionDestinationFileVersion = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ns();


                                    _actionStatus = Resources.MMListError;
                                    _actionRemarks = creationError;
                                    _actionSorceItemID = sourceSubWeb.ID.ToString();

                                }

                            }
                            else
                            {
                                // The template could not be resolved. _actionRemarks is left as
                                // set by the fallback branch above, and the source base URL is the
                                // parent site's URL rather than the web's own.
                                _actionStatusIndex = -1;
                                _actionResult = -1;
                                _actionSourceBaseURL = sourceSubWeb.ParentSite.Url;
                                _actionSourceItemName = "";
                                _actionSourceFileVersion = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ns();
                                _actionDestination = "";
                                _actionDestinationItemName = "";
                                _actionDestinationFileVersion = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ns();
                                _actionDestinationBaseURL = destinationWeb.Url;
                                _actionSorceItemID = sourceSubWeb.ID.ToString();
                                _actionStatus = Resources.MMListError;

                            }
                        }
                    }
                }





            }
            catch (Exception ex)
            {
                // Both URLs are logged with the message. The return below yields null or the
                // existing web, depending on how far the method got.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.MMProductName, "GetAssociateDestinationWeb", new object[] { ex.Message, destinationWeb.Url, sourceSubWeb.Url });
            }
            return associateDestinationWeb;
        }


        /// <summary>
        /// Opens the web at url through requestManager, converts its URLs using the fill-in append
        /// setting, and rebuilds _x64updater for it. On failure _actionRemarks receives the best
        /// message available and null is returned.
        /// </summary>
        private Web Getweb(string url, RequestManager requestManager)
        {
            Web web = null;
            string errorMessage = "";
            
            // Trailing forward and back slashes are removed, so "sites/a//" becomes "sites/a".
            url = url.TrimEnd(new char[]{'/', '\\'});

            try
            {
                web = requestManager.GetWeb(url, ref errorMessage, null);
                
                web.ConvertURLFromServerToDefault(_taskSettings.Metadata.FillInFieldAppendType);
                // _x64updater is shared instance state; each successful call replaces it with an
                // updater bound to this web, which later creation and list checks read.
                _x64updater = new SPMetadataRemoteUpdater(web.Url, web.ThemeUrl, requestManager, web.RequestManager.CurrentSite);
                
                return web;
            }

            catch (RuntimeModelAccessException rex)
            {
                // For a RuntimeModelAccessException, a SOAP inner exception contributes its Detail
                // text, or its Message when that text is empty; any other inner exception
                // contributes its Message. This case is not written to the error log, and with no
                // inner exception _actionRemarks is left unchanged.
                SoapException innerException = null;

                if (rex.InnerException != null)
                {
                    if (typeof(SoapException).Equals(rex.InnerException.GetType()))
                    {
                        innerException = (SoapException)rex.InnerException;
                        _actionRemarks = innerException.Detail.InnerText;
                        if (string.IsNullOrEmpty(_actionRemarks))
                        {
                            _actionRemarks = rex.InnerException.Message;
                        }
                    }
                    else
                    {
                        _actionRemarks = rex.InnerException.Message;
                    }
                    innerException = null;
                }

            }
            catch (SoapException ex)
            {
                // Detail can be null on a SoapException, in which case Message is used.
                _actionRemarks = ex.Detail != null ? ex.Detail.InnerText : ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.MMProductName, Resources.MMFuncName_GetWeb, new object[] { url, _actionRemarks, ex.Message });
               
            }

            catch (Exception ex)
            {
                _actionRemarks = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.MMProductName, Resources.MMFuncName_GetWeb, new object[] { url, ex.Message });
               
            }
            finally
            {
                if (web != null)
                {
                    web.Dispose();
                    web = null;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns the first sub-area of destinationArea whose name equals sourceSubArea's name,
        /// ignoring case. GetSubAreas is called with that name before SubAreas is scanned. Returns
        /// null when nothing matches or on a logged error.
        /// </summary>
        private Area GetAssociateDestinationArea(Area sourceSubArea, Area destinationArea)
        {
            Area associateDestinationArea = null;

            try
            {
                destinationArea.GetSubAreas(sourceSubArea.Name);

                foreach (Area destSubArea in destinationArea.SubAreas)
                {
                    if (string.Equals(destSubArea.Name, sourceSubArea.Name, StringComparison.InvariantCultureIgnoreCase))
                    {
                        associateDestinationArea = destSubArea;
                        break;
                    }

                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.MMProductName, "GetAssociateDestinationArea", ex.Message);
            }

            return associateDestinationArea;
        }


        /// <summary>
        /// Returns the destination list for sourceList in destinationWeb, the same object kept in
        /// _destinationList. It deletes the list first when redo or the replace option allows, and
        /// creates it when it is missing. _newName is always cleared in finally, so a rename
        /// applies to one call only.
        /// </summary>
        private List GetAssociateDestinationList(Web destinationWeb, List sourceList, bool doesWebNewlyCreated)
        {
            bool isListCreationReqd = false;
            _isElligleForListDelete = false;
            try
            {

                // The activity row is keyed by the _sourceList field's URL, not the parameter. An
                // earlier error result blocks export on reimport and allows deletion on redo.
                if (this._isTaskReimport || this._isRedo)
                {
                    DataRow[] activityRow = this._taskSettings.GetReimportActivityRow(this._sourceList.Url, this._sourceIndex.ToString(), LoggingConstants.Ex);

                    if (activityRow != null && activityRow.Length != 0)
                    {
                        DataRow dr = activityRow[0];

                        if (dr[LoggingConstants.SourceName].ToString() == _sourceList.Url && dr[LoggingConstants.Fresult].ToString() == LoggingConstants.ResultError)
                        {
                            
                                if (_isTaskReimport)
                                {
                                


                                    _isElligleForListExport = false;
                                }
                                if (_isRedo)
                                {
                                   

                                    _isElligleForListDelete = true;
                                }
                            
                        }
                    }

                }
                // PrepareListExport decides whether the list is to be exported at all. When it
                // returns false, a permission-mismatch status is set, the lookup is skipped, and
                // _destinationList is returned unchanged.
                this._isListCreatedByXPlica = false;
                isListCreationReqd = PrepareListExport(sourceList);
                if (!isListCreationReqd)
                {
                    _actionStatus = Resources.MMData_PermissonMismatch;
                }
                else
                {
                    // The lookup uses _newName when it is set, otherwise the source list's name.
                    _destinationList = destinationWeb.GetList(_newName == string.Empty ? sourceList.Name : _newName);
                    // Incremental runs never delete an existing list. Otherwise the list is
                    // deleted when redo allows it or ReplaceAvailableList is set.
                    if (!this._isIncrement)
                    {
                        if (((_isElligleForListDelete && _destinationList != null) || (this._taskSettings.SiteOptions.ReplaceAvailableList && this._destinationList != null))
                           )
                        {
                            if (destinationWeb.DeleteList(_destinationList.Url, _destinationList.Name, destinationWeb.Url) == true)
                            {
                                _destinationList = null;
                                _isListDeleted = true;
                            }
                            else
                            {

                                // A failed delete is recorded and tracked as an error, but
                                // processing continues. The list stays in _destinationList, so the
                                // creation step below skips it because it is not null.
                                _actionResult = -1;
                                _actionStatus = Resources.MMCrawlError;
                                _actionRemarks = Resources.MMCrawlError_Rem;
                                _entryWebErrors++;
                                TrackImportProcess();
                            }


                        }
                    }
                    if (_isElligleForListExport)
                    {
                        // Creation needs export eligibility, a missing list and
                        // PrepareListExport's approval. It also needs either a destination newer
                        // than 2007 or a metadata-capable _x64updater on a site that is not
                        // on-premise.
                        if (((this._destinationWeb.RequestManager.CurrentSite.VersionNumber > SPVersionFamily.SP2007 && this._destinationList == null) && isListCreationReqd) || (this._destinationList == null && isListCreationReqd && _x64updater != null && _x64updater.CanUpdateSystemMetadata && destinationWeb.RequestManager.SharePointType != SharePointType.SharePointOnPremise))
                        {
                            _destinationList = this.CreateList(destinationWeb, _sourceList);
                        }

                    }
                }






            }
            catch (Exception ex)
            {
                // Errors are logged and swallowed; the current _destinationList is still returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.MMProductName, "GetAssociateDestinationList", ex.Message);
            }
            finally
            {
                _newName = string.Empty;
            }
            return this._destinationList;
        }


        
    }
}
