/*
 * Exports web parts from source SharePoint lists and pages to their target counterparts in three
 * phases: list-view pages, list form pages, and publishing or wiki file pages. For each page it
 * reads the source web part XML and has the target object rewrite it with GUID and URL
 * replacements. The outcome is written into the shared _action* fields, and a tracking row is
 * recorded with TrackImportProcess. When the metadata updater allows it, links are then replaced
 * under the source web's folder path. _x64updater is disposed at the start and rebuilt for each
 * list-view web part, and the form and file phases reuse whichever updater that phase left behind.
 * Failures are caught and logged at the item, page and phase levels, so one bad item does not stop
 * the rest.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using Microsoft.SharePoint.Client;
using System.Reflection;
using System.Text;

using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;

using Pelvera.DMS;
using Pelvera.Common.Logging;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.TAM;
using Pelvera.XPlica.Exporting.BOM;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Model;
using Pelvera.XPlica.Model.Product;
using Pelvera.XPlica.Exporting.UpgradeManagement;
using static Pelvera.XPlica.Exporting.Model.WebParts;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {

        /// <summary>
        /// Does nothing unless the web part option is Migrate and the option type is List or Both.
        /// Inside that, each phase also checks its own setting (listViewWebparts, formWebparts,
        /// pageWebparts), so any combination of the three can run. Exceptions that reach the outer
        /// level are logged, not rethrown.
        /// </summary>
        private void ExportWebPartForList()
        {
            try
            {
                // Drops any updater from an earlier run. _x64updater is therefore null for the
                // rest of the method unless the list-view loop creates one, and the form and file
                // phases skip link replacement in that case.
                if (_x64updater != null)
                {
                    _x64updater.Dispose();
                    _x64updater = null;
                }

                if (_taskSettings.Webparts.option == WebParts.WebpartOptions.Migrate) //If option is YES
                {

                    #region List Webparts Export
                    // All three phases sit inside this check, including form pages and file pages.
                    // Any other option type skips the whole export, even when the form or page
                    // settings are Migrate.
                    if (_taskSettings.Webparts.optionType == WebpartOptionsType.List ||
                            _taskSettings.Webparts.optionType == WebpartOptionsType.Both)
                    {
                        if (_taskSettings.Webparts.listViewWebparts == WebpartOptions.Migrate)
                        {
                            try
                            {
                                // Marks the start of the list-view phase in the export log. The
                                // matching end entry is written after the phase's catch, so it
                                // appears even when the phase fails.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_WebParts_Exporting);

                                _actionName = XPlicaSR.WU_WEBPARTS;
                                UpdateRunnerUI(XPlicaSR.WU_According_Settings, _index, UIUpdateState.Migration);
                                // When _webPartDetails is null, a "not found" entry is logged and
                                // the phase ends. An empty collection runs no iterations and logs
                                // nothing per item.
                                if (_webPartDetails != null)
                                {
                                    foreach (WebPartManager webpart in _webPartDetails)
                                    {
                                        try
                                        {
                                            // Fills in the missing web from the list and stores it
                                            // on the WebPartManager. Later calls here, and any
                                            // later use of the same manager, then find it already
                                            // set.
                                            if (webpart.SourceWeb == null)
                                                webpart.SourceWeb = webpart.SourceList.GetWeb();

                                            if (webpart.TargetWeb == null)
                                                webpart.TargetWeb = webpart.TargetList.GetWeb();

                                            // Only one updater is alive at a time: the previous
                                            // one is disposed before a new one is built from the
                                            // target web's URL, SharePoint version, request
                                            // manager and group name. The updater built for the
                                            // last web part outlives the loop and is the one the
                                            // form and file phases use.
                                            if (_x64updater != null)
                                                _x64updater.Dispose();
                                            _x64updater = new SPMetadataRemoteUpdater(webpart.TargetWeb.GetWebUrl(), webpart.TargetWeb.GetSPVersion(), webpart.TargetWeb.RequestManager, webpart.TargetWeb.GetStsGroupName());

                                            // Pages whose URL ends with the forms folder constant
                                            // are skipped here, because form pages are handled in
                                            // their own phase. The updater has already been
                                            // rebuilt before this skip.
                                            if (webpart.SourceURl.EndsWith(XPlicaSR.LS_FORMS_FOLDER, System.StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                continue;
                                            }

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, XPlicaSR.LS_WpUrlVersion, new object[] { XPlicaSR.LS_WebpartUrl, webpart.SourceURl });

                                            // Each child node of the returned XML is treated as
                                            // part of the page's web part data. A null result
                                            // makes the next log call throw, and the per-web-part
                                            // catch below logs that and moves on.
                                            XmlNode webpartStorage = webpart.SourceList.GetOfflineWebPartXml(webpart.SourceURl); //To get the SubWebparts,we are using Webpath Query Xml

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, XPlicaSR.LS_WebpartAcessirWebpath, new object[] { XPlicaSR.LS_WebpartUrl, webpartStorage.OuterXml });

                                            // The action name shown in the UI and tracking is
                                            // built from the source list name between two fixed
                                            // text constants.
                                            _actionName = XPlicaSR.WU_WebParts_On + webpart.SourceList.GetListName() + XPlicaSR.WU_LIST;
                                            _actionSource = webpart.SourceURl;
                                            _actionDestination = webpart.TargetUrl;

                                            UpdateRunnerUI(XPlicaSR.WU_WebParts_On + webpart.SourceList.GetListName() + XPlicaSR.WU_LIST, _index, UIUpdateState.Migration);

                                            // Pages with zero or one child node get no XML
                                            // rewrite, no tracking row and no link replacement.
                                            // For example, a page whose XML has exactly one child
                                            // node is passed over silently.
                                            if (webpartStorage.HasChildNodes && webpartStorage.ChildNodes.Count > 1)
                                            {
                                                //Get Replaceable URL Guids for the webparts.
                                                List<ReplaceableGuids> replaceableGuids = new List<ReplaceableGuids>();

                                                // Despite its name, this value is derived from the
                                                // target URL. Replace removes every occurrence of
                                                // the target web URL, not just a leading one. For
                                                // example, web URL W and target W +
                                                // "/Lists/Tasks/AllItems.aspx" give
                                                // "/Lists/Tasks/AllItems.aspx".
                                                string sourceWebURIPath = string.Empty;

                                                sourceWebURIPath = webpart.TargetUrl.Replace(webpart.TargetList.GetWeb().GetWebUrl(), "");

                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_webPathURL, sourceWebURIPath);



                                                // Holds at most one remark, and only when the web
                                                // part action is Replace.
                                                List<string> actionRemarks = new List<string>();

                                                string rootListFolderName = string.Empty;
                                                // The root folder lookup only happens when the web
                                                // part action option is Replace. Otherwise actionRemarks
                                                // stays empty.
                                                if (_taskSettings.Webparts.webPartAction == ExistingWebpartSettings.Replace)
                                                {
                                                    // TrimStart removes the leading slash, so
                                                    // "/Lists/Tasks/AllItems.aspx" is passed on as
                                                    // "Lists/Tasks/AllItems.aspx".
                                                    rootListFolderName = webpart.TargetWeb.GetLibraryRootFolderName(sourceWebURIPath.TrimStart('/'));
                                                    if (string.IsNullOrEmpty(rootListFolderName))
                                                    {
                                                        actionRemarks.Add(XPlicaSR.IOM_RootFolder_Not_Found);
                                                    }
                                                    else
                                                    {
                                                        // The TM_LIST_TEMPLATE_NAME prefix marks a
                                                        // successful lookup. The tracking branch below tests
                                                        // for it and strips it again, leaving only the
                                                        // folder name in the remarks.
                                                        actionRemarks.Add(XPlicaSR.TM_LIST_TEMPLATE_NAME + rootListFolderName);
                                                    }
                                                }


                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, new object[] { XPlicaSR.UpdateXmlWebparts});


                                                // Both webs, both page URLs and the source XML are
                                                // passed in, and replaceableGuids is filled by
                                                // reference. A non-empty returned list is treated as
                                                // a reason to mark this page as skipped.
                                                List<string> replaceableGuidsTracker = webpart.TargetList.UpdateOfflineWebPartXml(webpart.SourceList.GetWeb(), webpart.TargetWeb, webpart.SourceURl, webpart.TargetUrl, webpartStorage, ref replaceableGuids);

                                                // A null or empty tracker list falls through to the
                                                // Replace-remark branch. Any entries in it produce a
                                                // tracking row with result -1 and status skipped.
                                                if (replaceableGuidsTracker != null && replaceableGuidsTracker.Count() > 0)
                                                {
                                                    _actionResult = -1;
                                                    _actionSourceBaseURL = webpart.SourceList.GetListUrl();
                                                    _actionDestinationBaseURL = webpart.TargetList.GetListUrl();
                                                    _actionSource = webpart.SourceURl;
                                                    _actionDestination = webpart.TargetUrl;
                                                    // Page-level rows have no item name, and version and
                                                    // size are recorded as unknown.
                                                    _actionSourceItemName = "";
                                                    _actionDestinationItemName = "";
                                                    _actionSourceFileVersion = XPlicaSR.UNKNOWN;
                                                    _actionDestinationFileVersion = XPlicaSR.UNKNOWN;
                                                    _actionFileSize = XPlicaSR.UNKNOWN;
                                                    _actionStatus = XPlicaSR.WU_SKIPPED;
                                                    // Each tracker entry goes on its own line followed
                                                    // by a line break. For example, entries "a" and "b"
                                                    // become "a", newline, "b", newline.
                                                    StringBuilder actionRemarksTracking = new StringBuilder();
                                                    foreach (string remarks in replaceableGuidsTracker)
                                                    {
                                                        actionRemarksTracking.Append(remarks);
                                                        actionRemarksTracking.AppendLine();
                                                    }
                                                    _actionRemarks = actionRemarksTracking.ToString();
                                                    TrackImportProcess();
                                                }
                                                else
                                                {
                                                    // When nothing was skipped, a row is tracked only if
                                                    // the Replace lookup added a remark. For any other
                                                    // web part action the list stays empty and no row is
                                                    // written for a successful page.
                                                    if (actionRemarks != null && actionRemarks.Count() > 0)
                                                    {
                                                        StringBuilder actionRemarksTracking = new StringBuilder();
                                                        foreach (string remarks in actionRemarks)
                                                        {
                                                            actionRemarksTracking.Append(remarks);
                                                            actionRemarksTracking.AppendLine();
                                                        }
                                                        bool isException = false;
                                                        // Because only one remark is ever added, the joined
                                                        // text starts with the prefix exactly when the root
                                                        // folder was found. In that case the prefix is
                                                        // removed and the folder name goes into the remarks
                                                        // with an empty status. Otherwise the "not found"
                                                        // message becomes the status. Either way the result
                                                        // is 1. For example, a folder named Tasks gives
                                                        // remarks "Tasks" plus a line break.
                                                        if (actionRemarksTracking.ToString().StartsWith(XPlicaSR.TM_LIST_TEMPLATE_NAME, System.StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            isException = true;
                                                        }
                                                        if (isException)
                                                        {
                                                            _actionResult = 1;
                                                            _actionRemarks = actionRemarksTracking.ToString().Replace(XPlicaSR.TM_LIST_TEMPLATE_NAME, "");
                                                            _actionStatus = "";
                                                        }
                                                        else
                                                        {
                                                            _actionResult = 1;
                                                            _actionStatus = actionRemarksTracking.ToString();
                                                            _actionRemarks = "";
                                                        }


                                                        // The location fields are set after the result
                                                        // branch and hold the same values in both cases.
                                                        // They are all assigned before TrackImportProcess is
                                                        // called.
                                                        _actionSourceBaseURL = webpart.SourceList.GetListUrl();
                                                        _actionDestinationBaseURL = webpart.TargetList.GetListUrl();
                                                        _actionSource = webpart.SourceURl;
                                                        _actionDestination = webpart.TargetUrl;
                                                        _actionSourceItemName = "";
                                                        _actionDestinationItemName = "";
                                                        _actionSourceFileVersion = XPlicaSR.UNKNOWN;
                                                        _actionDestinationFileVersion = XPlicaSR.UNKNOWN;
                                                        _actionFileSize = XPlicaSR.UNKNOWN;
                                                        TrackImportProcess();
                                                    }
                                                }

                                                // Link replacement runs whatever the tracking
                                                // outcome, as long as the page passed the child-node
                                                // check.
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_SettingWebpThUpdate);

                                                try
                                                {
                                                    // Runs only when this page's updater exists and
                                                    // reports that it can update system metadata.
                                                    if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                                                    {
                                                        string strFolder = string.Empty;
                                                        // strFolder becomes the local path of the source web
                                                        // URL, for example "/sites/a" for a web at that
                                                        // path. An empty or whitespace path falls back to
                                                        // the bslash constant. The Uri constructor throws on
                                                        // a malformed URL, and the outer catch logs that.
                                                        Uri contentFolderUri = new Uri(webpart.SourceList.GetWeb().GetWebUrl());
                                                        strFolder = contentFolderUri.LocalPath;
                                                        if (string.IsNullOrEmpty(strFolder.Trim()))
                                                            strFolder = XPlicaSR.bslash;

                                                        if (strFolder != null && strFolder != string.Empty)
                                                        {
                                                            try
                                                            {
                                                                // Links are replaced using the source web folder
                                                                // path and this page's target URL.
                                                                _x64updater.ReplaceLinks(strFolder, webpart.TargetUrl);
                                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_SettingWebpThUpdate, XPlicaSR.LS_LinksReplacement);
                                                            }
                                                            catch (Exception lrex)
                                                            {
                                                                // Inner and outer catches both log the message only.
                                                                // A failed link replacement does not affect tracking
                                                                // or the remaining web parts.
                                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.DisplayableException, XPlicaSR.MN_Replace_Button_Clicked, lrex.Message);
                                                            }
                                                        }
                                                    }
                                                }
                                                catch (Exception lrex)
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.DisplayableException, XPlicaSR.MN_Replace_Button_Clicked, lrex.Message);
                                                }
                                            }
                                        }
                                        catch (Exception ex1)
                                        {
                                            // Any failure for one list-view web part is logged
                                            // with its source and target URLs, and the loop
                                            // continues with the next one.
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.DisplayableException, XPlicaSR.LS_WebPart_Export_Failed, new object[] { ex1.Message, webpart.SourceURl, webpart.TargetUrl });
                                        }
                                    }//End of Webpart Loop
                                }//End of Webpart validation
                                else
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.MigratingExceptions, XPlicaSR.LS_WebPart_Not_Found, XPlicaSR.NO_WEBPARTS_FOUND);
                                }
                            }
                            catch (Exception ex1)
                            {
                                // Catches failures outside the per-item handling, such as
                                // enumerating _webPartDetails. The end-of-phase log line after it
                                // still runs.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.MigratingExceptions, XPlicaSR.LS_WebPart_Not_Found, ex1.Message);
                            }

                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_WebParts_Exporting_End);
                        }
                        #endregion List Webparts


                        #region Form Page Webpart
                        // The form page phase rewrites web parts on list form files that exist, by
                        // name, in both the source and the target list.
                        if (_taskSettings.Webparts.formWebparts == WebpartOptions.Migrate)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_FormsWebParts_Export_Start);

                            // Sets the form page action name and reports it to the runner UI
                            // before the per-list loop begins.
                            _actionName = XPlicaSR.WU_FormPageWebparts;
                            UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                            _actionName = XPlicaSR.WU_FormPageWebparts;
                            UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                            // A failure for one list or form is logged, and the remaining forms and the
                            // file page region still run.
                            foreach (WebPartManager webpart in _formPageWebparts)
                            {
                                try
                                {
                                // For each list, the UI first shows the list URLs and then each
                                // form file's full URLs as it is processed.
                                _actionSource = webpart.SourceList.GetListUrl();
                                _actionDestination = webpart.TargetList.GetListUrl();
                                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                                // Called on the target web's request manager before this list's
                                // form files are listed or updated.
                                webpart.TargetList.GetWeb().RequestManager.SetForms(true);
                                // Only file names found in both lists are processed. A source form
                                // with no same-named target form is skipped with no log entry.
                                List<string> formPageSWPFiles = webpart.SourceList.GetFormPageSWPFiles();
                                List<string> formPageDWPFiles = webpart.TargetList.GetFormPageSWPFiles();
                                foreach (string formPageSWPFile in formPageSWPFiles)
                                {
                                    try
                                    {
                                    // The path is the list URL, the forms folder constant and the
                                    // file name joined with no separator added. Any slashes
                                    // therefore have to come from the list URL or the constant.
                                    // For example, list URL L, constant F and "DispForm.aspx" give
                                    // L + F + "DispForm.aspx".
                                    string fileWithPath = webpart.SourceList.GetListUrl() + XPlicaSR.LS_FORMS_FOLDER + formPageSWPFile;
                                    if (formPageDWPFiles.Contains(formPageSWPFile))
                                    {
                                        _actionSource = fileWithPath;
                                        _actionDestination = webpart.TargetList.GetListUrl() + XPlicaSR.LS_FORMS_FOLDER + formPageSWPFile;
                                        UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                                        XmlNode formPageWPXml = webpart.SourceList.GetOfflineWebPartXml(fileWithPath);
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, XPlicaSR.LS_FormPageWpUrl, new object[] { XPlicaSR.LS_WebPath_Query_Xml, fileWithPath });

                                        // Unlike the list-view phase, a null XML result is checked
                                        // here. The same rule of more than one child node applies.
                                        if (formPageWPXml != null && formPageWPXml.HasChildNodes && formPageWPXml.ChildNodes.Count > 1)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_FormsWebParts_Export_Start);

                                            string sourceWebURIPath = string.Empty;

                                            // Computed with the same target-URL replacement as in
                                            // the list-view phase, and written to the log.
                                            sourceWebURIPath = webpart.TargetUrl.Replace(webpart.TargetList.GetWeb().GetWebUrl(), "");
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_webPathURL, sourceWebURIPath);


                                            //Get Replaceable URL Guids for the webparts.
                                            List<ReplaceableGuids> replaceableGuids = new List<ReplaceableGuids>();

                                            // The target web comes from the target list rather
                                            // than from webpart.TargetWeb. The destination URL is
                                            // rebuilt from the target list URL and the form name.
                                            // replaceableGuids starts empty for each form.
                                            List<string> replaceableGuidsTracker = webpart.TargetList.UpdateOfflineWebPartXml(webpart.SourceList.GetWeb(), webpart.TargetList.GetWeb(), fileWithPath, webpart.TargetList.GetListUrl() + XPlicaSR.LS_FORMS_FOLDER + formPageSWPFile, formPageWPXml, ref replaceableGuids);

                                            // Only skipped forms produce a tracking row. A form
                                            // that updates without tracker entries records
                                            // nothing, since this phase has no Replace-remark
                                            // branch.
                                            if (replaceableGuidsTracker != null && replaceableGuidsTracker.Count() > 0)
                                            {
                                                _actionResult = -1;
                                                _actionSourceBaseURL = webpart.SourceList.GetListUrl();
                                                _actionDestinationBaseURL = webpart.TargetList.GetListUrl();
                                                _actionSource = fileWithPath;
                                                _actionDestination = webpart.TargetList.GetListUrl() + XPlicaSR.LS_FORMS_FOLDER + formPageSWPFile;
                                                _actionSourceItemName = "";
                                                _actionDestinationItemName = "";
                                                _actionSourceFileVersion = XPlicaSR.UNKNOWN;
                                                _actionDestinationFileVersion = XPlicaSR.UNKNOWN;
                                                _actionFileSize = XPlicaSR.UNKNOWN;
                                                // The row uses the form's own source and destination
                                                // URLs, with status skipped and one remark line per
                                                // tracker entry.
                                                _actionStatus = XPlicaSR.WU_SKIPPED;
                                                StringBuilder actionRemarks = new StringBuilder();
                                                foreach (string remarks in replaceableGuidsTracker)
                                                {
                                                    actionRemarks.Append(remarks);
                                                    actionRemarks.AppendLine();
                                                }
                                                _actionRemarks = actionRemarks.ToString();
                                                TrackImportProcess();
                                            }

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_SettingWebpThUpdate);

                                            try
                                            {
                                                // Uses the updater left by the list-view phase. It
                                                // is null when that phase was off or built none, and
                                                // link replacement is then skipped for every form.
                                                if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                                                {
                                                    string strFolder = string.Empty;
                                                    Uri contentFolderUri = new Uri(webpart.SourceList.GetWeb().GetWebUrl());
                                                    strFolder = contentFolderUri.LocalPath;
                                                    if (string.IsNullOrEmpty(strFolder.Trim()))
                                                        strFolder = XPlicaSR.bslash;

                                                    if (strFolder != null && strFolder != string.Empty)
                                                    {
                                                        try
                                                        {

                                                            // Links are replaced under the source web's folder
                                                            // path, targeting this form's URL on the target
                                                            // list.
                                                            _x64updater.ReplaceLinks(strFolder, webpart.TargetList.GetListUrl() + XPlicaSR.LS_FORMS_FOLDER + formPageSWPFile);
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_Settingformpagewebpth);
                                                        }
                                                        catch (Exception lrex)
                                                        {
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.DisplayableException, XPlicaSR.MN_Replace_Button_Clicked, lrex.Message);
                                                        }
                                                    }
                                                }
                                            }
                                            catch (Exception lrex)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.DisplayableException, XPlicaSR.MN_Replace_Button_Clicked, lrex.Message);
                                            }

                                        }
                                    }
                                    }
                                    catch (Exception ex1)
                                    {
                                        // A failing form is logged with both constructed form
                                        // URLs, and the loop moves on to the next form of the same
                                        // list.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.DisplayableException, XPlicaSR.LS_WebPart_Export_Failed, new object[] { ex1.Message, webpart.SourceList.GetListUrl() + XPlicaSR.LS_FORMS_FOLDER + formPageSWPFile, webpart.TargetList.GetListUrl() + XPlicaSR.LS_FORMS_FOLDER + formPageSWPFile });
                                    }
                                }
                                }
                                catch (Exception ex1)
                                {
                                    // A failure outside the per-form handling, such as loading the
                                    // form file lists, is logged with the manager's page URLs. The
                                    // next list is then processed.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.DisplayableException, XPlicaSR.LS_WebPart_Export_Failed, new object[] { ex1.Message, webpart.SourceURl, webpart.TargetUrl });
                                }
                            }
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_FormsWebParts_Export_End);

                        }
                        #endregion Form Page WebPart

                        #region File WebParts(Publishing and Wiki)
                        // The file page phase handles publishing and wiki pages listed in each
                        // manager's FileWebPartDetails. Each entry is processed independently.
                        if (_taskSettings.Webparts.pageWebparts == WebpartOptions.Migrate)
                        {
                            _actionName = XPlicaSR.WU_File_WebParts;
                            UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_File_WebParts_Exporting);

                            foreach (WebPartManager filewebpart in _filePageWebparts)
                            {
                                foreach (FileWebParts item in filewebpart.FileWebPartDetails)
                                {
                                    try
                                    {
                                        // Each file is looked up by its name and by its parent
                                        // folder URL, the bslash constant and the name, with true
                                        // as the third argument. The source and target files are
                                        // resolved separately.
                                        SPFile sourceFile = filewebpart.SourceList.GetFileByName(item.SourceFileName, item.SourceParentFolderUrl + XPlicaSR.bslash + item.SourceFileName, true);
                                        SPFile targetFile = filewebpart.TargetList.GetFileByName(item.TargetFileName, item.TargetParentFolderUrl + XPlicaSR.bslash + item.TargetFileName, true);

                                        // The shared list, approval, check-in comment, author and
                                        // timestamp fields are replaced with this file's values
                                        // before any tracking or PersistSystemData call for it.
                                        _sourceList = filewebpart.SourceList;
                                        _destinationList = filewebpart.TargetList;
                                        _contentApprovalStatus = item.ContentApprovalStatus;
                                        _contentApprovalStatusComment = item.ContentApprovalStatusComment;
                                        _fileCheckInComment = item.FileCheckInComment;
                                        _fileCreatedById = item.FileCreatedById;
                                        _fileModifiedById = item.FileModifiedById;
                                        _fileTimeCreated = item.FileTimeCreated;
                                        _fileTimeCreatedUtc = item.FileTimeCreatedUtc;
                                        _fileTimeLastModified = item.FileTimeLastModified;
                                        _fileTimeLastModifiedUtc = item.FileTimeLastModifiedUtc;
                                        _isFilePublishNeeded = item.IsFilePublishNeeded;


                                        // A null or missing source file skips the web part
                                        // rewrite, the layout restore and the tracking. The link,
                                        // check-in and persist steps after this block still run
                                        // for the item.
                                        if (sourceFile != null && sourceFile.Exists)
                                        {
                                            bool isPublishing = sourceFile.IsPublishingPage();
                                            string approvedPageLayout = string.Empty;
                                            //For publishing pages, get the original page layout

                                            #region FormPageListcheckinenabled
                                            if ((int)filewebpart.TargetList.GetWeb().RequestManager.GetMode() > 1 && isPublishing)
                                            {
                                                if (sourceFile.GetPropertyBag().ContainsKey(XPlicaSR.PublishingPageLayout) && sourceFile.GetPropertyBag()[XPlicaSR.PublishingPageLayout] != null)
                                                {
                                                    approvedPageLayout = sourceFile.GetPropertyBag()[XPlicaSR.PublishingPageLayout].ToString();
                                                }
                                            }


                                            #endregion FormPageListcheckinenabled

                                            // Fresh lists are created for each file, so GUID
                                            // replacements and missing term sets never carry over
                                            // between files.
                                            List<ReplaceableGuids> replaceableGuids = new List<ReplaceableGuids>();
                                            List<string> missingTermSetIds = new List<string>();

                                            _actionName = XPlicaSR.LS_UpdateFileWp;
                                            UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                                            // The web part action is passed as its integer value.
                                            // approvedPageLayout is passed by reference, so the
                                            // value written back below is whatever this call
                                            // leaves in it.
                                            List<string> replaceableGuidsTracker = targetFile.UpdateFileWebPartXml(sourceFile, ref replaceableGuids, ref approvedPageLayout, (int)_taskSettings.Webparts.webPartAction, ref missingTermSetIds);

                                            #region FormPageListcheckinenabled

                                            // For publishing pages, when the target request
                                            // manager mode is above 1, the list's major and minor
                                            // versioning is switched off, the page layout captured
                                            // earlier is written to the item, and then both flags
                                            // are set back to what they were, in a finally block,
                                            // so a failed layout write still restores them. Lists
                                            // that had neither flag on are left untouched.
                                            if ((int)filewebpart.TargetList.GetWeb().RequestManager.GetMode() > 1 && isPublishing)
                                            {
                                                //Versioning is switched off while the page layout is restored
                                                using (ClientContext ctx = _destinationRequestManager.CreateSharePointClientContext(filewebpart.TargetList.GetWeb().GetWebUrl()))
                                                {
                                                    // The web and the target list (looked up by ID) are
                                                    // loaded in one round trip, so their versioning
                                                    // flags can be read before anything changes.
                                                    ctx.Load(ctx.Web);
                                                    Microsoft.SharePoint.Client.List targetFormList = ctx.Web.Lists.GetById(filewebpart.TargetList.GetListID());
                                                    ctx.Load(targetFormList);
                                                    ctx.ExecuteQuery();
                                                    bool isOriginalEnableVersioning = false;
                                                    bool isOriginalEnableMinorVersions = false;

                                                    isOriginalEnableVersioning = targetFormList.EnableVersioning;
                                                    isOriginalEnableMinorVersions = targetFormList.EnableMinorVersions;

                                                    // The list is updated only when at least one flag is
                                                    // on. Both flags are then turned off together in a
                                                    // single extra round trip.
                                                    if (isOriginalEnableVersioning || isOriginalEnableMinorVersions)
                                                    {
                                                        targetFormList.EnableVersioning = false;
                                                        targetFormList.EnableMinorVersions = false;
                                                        targetFormList.Update();
                                                        ctx.ExecuteQuery();
                                                    }

                                                    try
                                                    {
                                                        // Although named targetList, this is the target
                                                        // file, loaded by server-relative URL together with
                                                        // its list item fields.
                                                        Microsoft.SharePoint.Client.File targetList = ctx.Web.GetFileByServerRelativeUrl(targetFile.GetServerRelativeUrl());
                                                        ctx.Load(targetList);
                                                        ctx.Load(targetList.ListItemAllFields);
                                                        ctx.ExecuteQuery();

                                                        Microsoft.SharePoint.Client.ListItem item1 = targetList.ListItemAllFields;
                                                        // Writes the captured layout to the item's layout
                                                        // field. It can be empty when the source property
                                                        // bag had no layout value.
                                                        item1[XPlicaSR.PublishingPageLayout] = approvedPageLayout;
                                                        item1.Update();
                                                        ctx.ExecuteQuery();
                                                    }
                                                    finally
                                                    {
                                                        // Restores both flags to their saved values even if
                                                        // loading or updating the item threw. The exception
                                                        // then propagates to the per-item catch.
                                                        if (isOriginalEnableVersioning || isOriginalEnableMinorVersions)
                                                        {
                                                            targetFormList.EnableVersioning = isOriginalEnableVersioning;
                                                            targetFormList.EnableMinorVersions = isOriginalEnableMinorVersions;
                                                            targetFormList.Update();
                                                            ctx.ExecuteQuery();
                                                        }
                                                    }
                                                }
                                            }
                                            #endregion FormPageListcheckinenabled

                                            // Skipped files are tracked with web URLs as base URLs
                                            // and the item file names filled in, unlike the
                                            // page-level rows of the other phases.
                                            if (replaceableGuidsTracker != null && replaceableGuidsTracker.Count() > 0)
                                            {
                                                _actionResult = -1;
                                                _actionSource = sourceFile.GetListUrl();
                                                _actionDestination = targetFile.GetListUrl();
                                                _actionSourceBaseURL = sourceFile.GetWeb().GetWebUrl();
                                                _actionDestinationBaseURL = targetFile.GetWeb().GetWebUrl();
                                                _actionSourceItemName = item.SourceFileName;
                                                _actionDestinationItemName = item.TargetFileName;
                                                _actionSourceFileVersion = XPlicaSR.UNKNOWN;
                                                _actionDestinationFileVersion = XPlicaSR.UNKNOWN;
                                                _actionFileSize = XPlicaSR.UNKNOWN;
                                                _actionStatus = XPlicaSR.WU_SKIPPED;

                                                StringBuilder actionRemarks = new StringBuilder();
                                                foreach (string remarks in replaceableGuidsTracker)
                                                {
                                                    actionRemarks.Append(remarks);
                                                    actionRemarks.AppendLine();
                                                }
                                                _actionRemarks = actionRemarks.ToString();
                                                TrackImportProcess();
                                            }
                                            else
                                            {
                                                // When nothing was skipped, a row is written only if
                                                // missing term set IDs were reported. A file that
                                                // updated cleanly records nothing.
                                                if (missingTermSetIds != null && missingTermSetIds.Count() > 0)
                                                {
                                                    StringBuilder actionRemarks = new StringBuilder();
                                                    foreach (string remarks in missingTermSetIds)
                                                    {
                                                        actionRemarks.Append(remarks);
                                                        actionRemarks.AppendLine();
                                                    }
                                                    bool isException = false;
                                                    // Uses the same prefix test as the list-view phase:
                                                    // text starting with TM_LIST_TEMPLATE_NAME goes,
                                                    // without the prefix, into the remarks. Anything
                                                    // else becomes the status.
                                                    if (actionRemarks.ToString().StartsWith(XPlicaSR.TM_LIST_TEMPLATE_NAME, System.StringComparison.InvariantCultureIgnoreCase))
                                                        isException = true;

                                                    if (isException)
                                                    {
                                                        _actionResult = 1;
                                                        _actionRemarks = actionRemarks.ToString().Replace(XPlicaSR.TM_LIST_TEMPLATE_NAME, "");
                                                        _actionStatus = "";
                                                    }
                                                    else
                                                    {
                                                        _actionResult = 1;
                                                        _actionStatus = actionRemarks.ToString();
                                                        _actionRemarks = "";
                                                    }
                                                    string missingTerms = string.Empty;
                                                    // A false result from getTaxonomyTermset means terms
                                                    // are missing, and missingTerms is filled by
                                                    // reference. With empty remarks the text is just the
                                                    // missing-term message. Otherwise the message is
                                                    // appended after a line break.
                                                    bool is_migration_required = !(targetFile.getTaxonomyTermset(sourceFile, ref missingTerms));
                                                    {
                                                        if (is_migration_required)
                                                        {
                                                            _actionRemarks = (string.IsNullOrEmpty(_actionRemarks.Trim()) ? "Missing Target Term: " + missingTerms + ". Migrate missing terms or term sets and import again to resolve the issue." : string.Concat(_actionRemarks, "\r\nMissing Target Term: " + missingTerms + ". Migrate missing terms or term sets and import again to resolve the issue."));
                                                        }
                                                        // These location and item fields are filled only
                                                        // inside the missing-term branch, right before the
                                                        // tracking row is recorded.
                                                        _actionSource = sourceFile.GetListUrl();
                                                        _actionDestination = targetFile.GetListUrl();
                                                        _actionSourceBaseURL = sourceFile.GetWeb().GetWebUrl();
                                                        _actionDestinationBaseURL = targetFile.GetWeb().GetWebUrl();
                                                        _actionSourceItemName = item.SourceFileName;
                                                        _actionDestinationItemName = item.TargetFileName;
                                                        _actionSourceFileVersion = XPlicaSR.UNKNOWN;
                                                        _actionDestinationFileVersion = XPlicaSR.UNKNOWN;
                                                        _actionFileSize = XPlicaSR.UNKNOWN;

                                                        TrackImportProcess();
                                                    }

                                                }
                                            }
                                        }

                                        try
                                        {
                                            // Link replacement for file pages runs only when the
                                            // source file's publishing value equals the html_aspx
                                            // constant and the updater allows it. The link target
                                            // is the target file's list URL.
                                            if (sourceFile.GetPublishing().Equals(XPlicaSR.html_aspx, System.StringComparison.InvariantCultureIgnoreCase) && _x64updater != null && _x64updater.CanUpdateSystemMetadata)
                                            {
                                                string strFolder = string.Empty;
                                                Uri contentFolderUri = new Uri(filewebpart.SourceList.GetWeb().GetWebUrl());
                                                strFolder = contentFolderUri.LocalPath;
                                                if (string.IsNullOrEmpty(strFolder.Trim()))
                                                    strFolder = XPlicaSR.bslash;

                                                if (strFolder != null && strFolder != string.Empty)
                                                {
                                                    try
                                                    {

                                                        // Links under the source web's folder path are
                                                        // replaced for the target file's list URL. A failure
                                                        // is logged as a link replacement error.
                                                        _x64updater.ReplaceLinks(strFolder, targetFile.GetListUrl());
                                                    }
                                                    catch (Exception lrex)
                                                    {
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.DisplayableException, XPlicaSR.LS_Replace_link, lrex.Message);
                                                    }
                                                }
                                            }
                                        }
                                        catch (Exception lrex)
                                        {
                                            // A failure in the link check or replacement is
                                            // logged, and the check-in and persist steps still
                                            // run.
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.DisplayableException, XPlicaSR.LS_FailedWPImpDynamic, lrex.Message);
                                        }

                                        try
                                        {
                                            // The target file's status is reset, then
                                            // overwrite-checked-in with an empty comment if
                                            // versioning is enabled. This is in its own try so
                                            // that a failure does not block persisting the system
                                            // data.
                                            targetFile.ResetStatus();
                                            if (targetFile.GetVersionEnabled())
                                                targetFile.CheckIn("", CheckInType.OverwriteCheckIn);
                                        }
                                        catch (Exception lrex)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.DisplayableException, XPlicaSR.LS_FailedWPImpDynamic, lrex.Message);
                                        }
                                        try
                                        {
                                            // The system fields captured above are persisted only
                                            // when the target file reports a modification.
                                            if (targetFile.IsModified())
                                            {
                                                PersistSystemData(targetFile);
                                            }
                                        }
                                        catch (Exception lrex)
                                        {

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.DisplayableException, XPlicaSR.LS_FailedWPImpDynamic, lrex.Message);
                                        }
                                    }
                                    catch (Exception ex1)
                                    {
                                        // A failure for one file entry is logged, and the loop
                                        // continues with the next entry.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.MigratingExceptions, XPlicaSR.LS_FileWebPart_Export_Failed, ex1.Message);
                                    }
                                }//End of filewebpart loop

                            }
                            // Logged after all file managers have been processed. It is skipped
                            // only if an exception escapes the per-item catches.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Exporting, SeverityLevel.Error, XPlicaSR.LS_File_WebParts_Exporting_End);

                        }
                        #endregion End of Page WebParts
                    }
                }


            }
            catch (Exception wfEx)
            {
                // Last-level catch for anything not handled by a phase, including failures in
                // disposing the updater or reading settings.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.MigratingExceptions, SeverityLevel.Error, wfEx.Message);
            }


        }
    }
}
