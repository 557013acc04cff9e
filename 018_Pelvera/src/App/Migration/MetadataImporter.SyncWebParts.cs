/*
 * Copies web part content from migrated source pages to their target pages and records the outcome
 * of each page. The method runs up to four sections in a fixed order: list view pages, list form
 * pages, the site landing page, and other pages that hold web parts. A section runs only when its
 * ExportConfig.Webparts setting equals 0. Each section copies content with RetrieveFileID or
 * PushLandingPage, writes the returned messages into shared instance fields before calling
 * SetErrorResult, and then rewrites page links on the target through ViewUpdater. Failures are
 * logged for each page or file and the loop moves on to the next one.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting.RequestManagement;
using System.Linq;
using Encryption;
using Logging;
using SiteModel;

namespace App.Migration
{
    /// <summary>
    /// Copies web part content of migrated pages to the target site.
    /// </summary>
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        #region Private Methods

        /// <summary>
        /// Copies the web part content of list views, forms, the landing page and other pages.
        /// </summary>
        /// <param name="SourceSiteSvr">The source site request.</param>
        /// <param name="TargetSiteSvr">The target site request.</param>
        private void SyncWebParts(SiteModel.ExportRequest SourceSiteSvr, SiteModel.ExportRequest TargetSiteSvr)
        {
            // Anything not caught inside a section ends the whole method here, and the sections
            // after it do not run; for example, a failing SharePointListClient constructor stops
            // all four sections.
            try
            {
                // Both request objects are stored in instance members before any section runs, so
                // the rest of the class sees the current source and target for this call.
                ConnectionSettings = SourceSiteSvr;

                ItemLookup = TargetSiteSvr;

                ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(),
                    Strings.ExportProcessStartStr(), SourceSiteSvr.GetUrl(), TargetSiteSvr.GetUrl());

                // A client left from an earlier call is disposed before it is replaced, so each
                // call works with a client bound to the current target site.
                if (ViewUpdater != null)
                {
                    ViewUpdater.Dispose();
                    ViewUpdater = null;
                }

                // The new client is built from the target site's URL, credentials, request manager
                // and settings, and it is the client every section later uses for
                // ReplaceWebPageLinks.
                ViewUpdater = new SharePointListClient(TargetSiteSvr.GetUrl(), TargetSiteSvr.GetCredentials(), TargetSiteSvr.RequestManager
                    , TargetSiteSvr.GetSettings());

                #region Export ListWebpart Content
                // The list view section runs only when listViewWebparts equals 0; any other value
                // skips it and goes on to the form section.
                if (ExportConfig.Webparts.listViewWebparts == 0)
                {
                    try
                    {
                        ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_ListWebpartStarting());
                        // The status text is assigned to the shared field first, and
                        // SetExportResultInformation is called after it, so the status shown is
                        // the one just set.
                        _SCResultInformation = Strings.ExportContent_ListWebpartStatus();
                        SetExportResultInformation();

                        // A null list is not an error: it is logged as having no list web parts,
                        // and the section ends.
                        if (lstListWebpart != null)
                        {
                            foreach (MigrationGroup webpart in lstListWebpart)
                            {
                                try
                                {
                                    // The root default page is skipped here because the landing
                                    // page section below pushes that page separately.
                                    if (webpart.SourcePageFile.EndsWith(Strings.RootDefaultPage(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        continue;
                                    }
                                    // The web part XML of the source page is read first, because
                                    // everything that follows depends on how many child nodes it
                                    // has.
                                    XmlNode sourceNode = webpart.Source.GetWebPartNode(webpart.SourcePageFile);

                                    // The page name, source file and target file are placed in
                                    // shared fields before the status call, so the progress entry
                                    // names the page being worked on.
                                    _SCResultInformation = Strings.ExportContent_SyncingNewPageStart() + webpart.Source.GetPageName() + Strings.StrDOT();
                                    _ExportingFile = webpart.SourcePageFile;
                                    _ListID = webpart.TargetPageFile;
                                    SetExportResultInformation();

                                    // Only a node with two or more children is copied; a node with
                                    // zero or one child leaves this page without any copy, result
                                    // or link rewrite.
                                    if (sourceNode.HasChildNodes && sourceNode.ChildNodes.Count > 1)
                                    {
                                        List<WebPartRecord> usr = new List<WebPartRecord>();

                                        string strInnerFullFilePath = string.Empty;
                                        strInnerFullFilePath = webpart.TargetPageFile.Replace(webpart.Target.GetWebResource().GetUrl(), "");
                                        ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_FilePath(), strInnerFullFilePath);

                                        List<string> lstUsr = new List<string>();
                                        // The list starts with one entry and is not passed to
                                        // RetrieveFileID, so its count is 1 and the else branch
                                        // below runs whenever no ids come back.
                                        lstUsr.Add(Strings.DefaultPAGEId());

                                        ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_StartingWebpartExport());

                                        // The web part records are passed by reference so that
                                        // RetrieveFileID can fill or replace the list; the
                                        // returned strings decide which result branch runs.
                                        List<string> fileiDs = webpart.Target.RetrieveFileID(webpart.Source.GetWebResource(), TargetSiteSvr, webpart.SourcePageFile, webpart.TargetPageFile, sourceNode, ref usr);

                                        // Returned ids go through the branch that sets
                                        // resultMessageType to -1; the message list below is used
                                        // only when this list is null or empty.
                                        if (fileiDs != null && fileiDs.Count() > 0)
                                        {
                                            resultMessageType = -1;
                                            SourceAssetUrl = webpart.Source.GetViewUrl();
                                            TargetAssetUrl = webpart.Target.GetViewUrl();
                                            _ExportingFile = webpart.SourcePageFile;
                                            _ListID = webpart.TargetPageFile;

                                            // Every result field is assigned in both branches,
                                            // because these are shared instance fields and any
                                            // field left unset would still hold the previous
                                            // page's value when SetErrorResult is called.
                                            SourceFileName = "";
                                            TargetFileName = "";

                                            ErrorMessage = Strings.EmptyStr();
                                            defaultApprovalState = Strings.EmptyStr();
                                            LogInformation = Strings.EmptyStr();
                                            ExceptionMessage = Strings.ExportErrorMessage();

                                            // The ids are joined one per line, each followed by a
                                            // line break, e.g. "a" and "b" become "a", newline,
                                            // "b", newline, and the whole text becomes the warning
                                            // message.
                                            StringBuilder result = new StringBuilder();
                                            foreach (string id in fileiDs)
                                            {
                                                result.Append(id);
                                                result.AppendLine();
                                            }

                                            WarningMessage = result.ToString();

                                            SetErrorResult();
                                        }
                                        else if (lstUsr != null && lstUsr.Count() > 0)
                                        {
                                            // The entries are joined one per line, the same way as
                                            // the ids above.
                                            StringBuilder result = new StringBuilder();
                                            foreach (string id in lstUsr)
                                            {
                                                result.Append(id);
                                                result.AppendLine();
                                            }
                                            bool stringSartsWithSvWpnewLine = false;
                                            // The joined text is checked for a leading StrNewLine
                                            // marker, with case ignored; the marker decides
                                            // whether the text is treated as a warning or as an
                                            // exception.
                                            if (result.ToString().StartsWith(Strings.StrNewLine(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                stringSartsWithSvWpnewLine = true;
                                            }
                                            // With the marker, every occurrence of it is removed
                                            // and the rest becomes the warning with no exception
                                            // text; without it, the whole text becomes the
                                            // exception with no warning. Both ways set
                                            // resultMessageType to 1.
                                            if (stringSartsWithSvWpnewLine)
                                            {
                                                resultMessageType = 1;
                                                WarningMessage = result.ToString().Replace(Strings.StrNewLine(), "");
                                                ExceptionMessage = "";
                                            }
                                            else
                                            {
                                                resultMessageType = 1;
                                                ExceptionMessage = result.ToString();
                                                WarningMessage = "";
                                            }

                                            // The asset URLs and file names are set again here
                                            // because this branch is reached without the id
                                            // branch's assignments.
                                            SourceAssetUrl = webpart.Source.GetViewUrl();
                                            TargetAssetUrl = webpart.Target.GetViewUrl();
                                            _ExportingFile = webpart.SourcePageFile;
                                            _ListID = webpart.TargetPageFile;

                                            SourceFileName = "";
                                            TargetFileName = "";

                                            ErrorMessage = Strings.EmptyStr();
                                            defaultApprovalState = Strings.EmptyStr();
                                            LogInformation = Strings.EmptyStr();

                                            SetErrorResult();
                                        }

                                        ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_SiteUserStart());
                                        try
                                        {
                                            // Link rewriting needs a connected client; if
                                            // ViewUpdater is null or not connected the step is
                                            // skipped with no log entry.
                                            if (ViewUpdater != null && ViewUpdater.IsConnected)
                                            {
                                                string fileDirName = string.Empty;
                                                Uri uri = new Uri(webpart.Source.GetWebResource().GetUrl());
                                                fileDirName = uri.LocalPath;
                                                // A local path that is empty or only whitespace is
                                                // replaced with the root path value.
                                                if (string.IsNullOrEmpty(fileDirName.Trim()))
                                                {
                                                    fileDirName = Strings.RootPath();
                                                }
                                                if (fileDirName != null && fileDirName != string.Empty)
                                                {
                                                    try
                                                    {
                                                        // Links under the source directory are rewritten on
                                                        // the target page; a failure is logged by the catch
                                                        // just below and does not stop the next page.
                                                        ViewUpdater.ReplaceWebPageLinks(fileDirName, webpart.TargetPageFile);
                                                        ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(),
                                                            Strings.ExportContent_SiteUserStart(), Strings.MsgTXTExportContent_SiteUsersSync());
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ExportLogger.GetInstance().WriteToLog(Strings.ErrorClassName(), Strings.ExportContent_ErrorWhileSyncingUserInfolistStr(), ex.Message);
                                                    }
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            // This outer catch takes failures from building the
                                            // Uri or checking the client, which the inner catch
                                            // does not cover.
                                            ExportLogger.GetInstance().WriteToLog(Strings.ErrorClassName(), Strings.ExportContent_ErrorWhileExportingUserInfolistStr(), ex.Message);
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Any failure for one page, including a null source node, is
                                    // logged with both page addresses and the loop goes on to the
                                    // next page.
                                    ExportLogger.GetInstance().WriteToLog(Strings.ErrorClassName(), Strings.ExportContent_NewPageError(), ex.Message,
                                        webpart.SourcePageFile, webpart.TargetPageFile);
                                }
                            }
                        }
                        else
                        {
                            // Reached only when the page list is null.
                            ExportLogger.GetInstance().WriteToLog(Strings.ProcessNewPages(), Strings.ExportForWebpartSvr(), Strings.NoListWebparts());
                        }
                    }
                    catch (Exception ex)
                    {
                        // Catches failures around the whole loop, such as the status calls at the
                        // start of the section.
                        ExportLogger.GetInstance().WriteToLog(Strings.ProcessNewPages(), Strings.ExportForWebpartSvr(), ex.Message);
                    }

                    // The stop entry is written even when the section ended through the catch
                    // above.
                    ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_ListWebpartStop());
                }
                #endregion

                #region Export FormWebpart Content
                // A failure for one list or form is logged, and the remaining forms, the landing
                // page and other-page sections still run.
                if (ExportConfig.Webparts.formWebparts == 0)
                {
                    // The form section runs only when formWebparts equals 0 and walks every
                    // package in formPackages.
                    ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_FormWebpartStarting());

                    _SCResultInformation = Strings.ExportContent_StartingFormwebpartContentExport();
                    SetExportResultInformation();

                    _SCResultInformation = Strings.ExportContent_StartingFormwebpartContentExport();
                    SetExportResultInformation();

                    foreach (MigrationGroup package in formPackages)
                    {
                        try
                        {
                        // The source and target view URLs of the list are shown as the current
                        // file and target before the form files are read.
                        _ExportingFile = package.Source.GetViewUrl();
                        _ListID = package.Target.GetViewUrl();
                        SetExportResultInformation();

                        package.Target.GetWebResource().RequestManager.EnableJSOMRequestForSPMode(true);

                        // The form file names of both lists are read once per package; only names
                        // found in both are copied.
                        List<string> arFilesForNewPage = package.Source.GetFormFileNames();

                        List<string> arFilesForTargetNewPage = package.Target.GetFormFileNames();

                        // Each source form file is handled inside its own try, so one bad file
                        // does not stop the other forms of the same list.
                        foreach (string strSourceFileName in arFilesForNewPage)
                        {
                            try
                            {
                            // The form address is the list view URL, a forward slash and the file
                            // name; the target address is built the same way from the target view
                            // URL.
                            string sourceFile = package.Source.GetViewUrl() + Strings.StrFwdSlash() +
                            strSourceFileName;
                            // List.Contains uses an exact, case-sensitive comparison, so
                            // "DispForm.aspx" matches only a target name spelled exactly the same,
                            // and a form with no match is skipped with no log entry.
                            if (arFilesForTargetNewPage.Contains(strSourceFileName))
                            {
                                _ExportingFile = sourceFile;
                                _ListID = package.Target.GetViewUrl() + Strings.StrFwdSlash() + strSourceFileName;

                                SetExportResultInformation();

                                XmlNode sourceNode = package.Source.GetWebPartNode(sourceFile);
                                // Here a null node is checked before its children are counted; as
                                // in the list section, zero or one child skips the copy.
                                if (sourceNode != null && sourceNode.HasChildNodes && sourceNode.ChildNodes.Count > 1)
                                {
                                    ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_FormWebpartStarting());
                                    string strInnerFullFilePath = string.Empty;
                                    // The shortened path is built from the package's
                                    // TargetPageFile, not from the form address, and is only
                                    // written to the log.
                                    strInnerFullFilePath = package.TargetPageFile.Replace(package.Target.GetWebResource().GetUrl(), "");
                                    ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_FormFilePath(), strInnerFullFilePath);

                                    List<WebPartRecord> formWebParts = new List<WebPartRecord>();
                                    // Unlike the list section, the target's web resource is passed
                                    // as the second argument here, and the target form address is
                                    // built from the target view URL and the source file name.
                                    List<string> fileiDs = package.Target.RetrieveFileID(package.Source.GetWebResource(),
                                        package.Target.GetWebResource(), sourceFile, package.Target.GetViewUrl() + Strings.StrFwdSlash() + strSourceFileName, sourceNode, ref formWebParts);

                                    // The form section has only the id branch; when no ids come
                                    // back, no result is recorded for the form and only the link
                                    // rewrite below runs.
                                    if (fileiDs != null && fileiDs.Count() > 0)
                                    {
                                        resultMessageType = -1;
                                        SourceAssetUrl = package.Source.GetViewUrl();
                                        TargetAssetUrl = package.Target.GetViewUrl();
                                        _ExportingFile = sourceFile;
                                        _ListID = package.Target.GetViewUrl() + Strings.StrFwdSlash() + strSourceFileName;

                                        SourceFileName = "";
                                        TargetFileName = "";

                                        ErrorMessage = Strings.EmptyStr();
                                        defaultApprovalState = Strings.EmptyStr();
                                        LogInformation = Strings.EmptyStr();
                                        ExceptionMessage = Strings.ExportErrorMessage();

                                        StringBuilder result = new StringBuilder();
                                        foreach (string id in fileiDs)
                                        {
                                            result.Append(id);
                                            result.AppendLine();
                                        }

                                        WarningMessage = result.ToString();

                                        SetErrorResult();
                                    }

                                    // The link rewrite runs for every copied form whether or not
                                    // ids came back.
                                    ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_SiteUserSync());
                                    try
                                    {
                                        if (ViewUpdater != null && ViewUpdater.IsConnected)
                                        {
                                            string fileDirName = string.Empty;
                                            // The directory is taken from the source web URL as in
                                            // the list section, with the same root path fallback.
                                            Uri uri = new Uri(package.Source.GetWebResource().GetUrl());
                                            fileDirName = uri.LocalPath;
                                            if (string.IsNullOrEmpty(fileDirName.Trim()))
                                            {
                                                fileDirName = Strings.RootPath();
                                            }
                                            if (fileDirName != null && fileDirName != string.Empty)
                                            {
                                                try
                                                {
                                                    // Links are rewritten on the target form address,
                                                    // not on the package's target page file.
                                                    ViewUpdater.ReplaceWebPageLinks(fileDirName, package.Target.GetViewUrl() + Strings.StrFwdSlash() + strSourceFileName);
                                                    ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.MsgTXTExportContent_SiteUserSync());
                                                }
                                                catch (Exception ex)
                                                {
                                                    ExportLogger.GetInstance().WriteToLog(Strings.ErrorClassName(), Strings.ExportContent_LogMsg00005(), ex.Message);
                                                }
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ExportLogger.GetInstance().WriteToLog(Strings.ErrorClassName(), Strings.ExportContent_LogMsg00006(), ex.Message);
                                    }
                                }
                            }
                            }
                            catch (Exception ex)
                            {
                                // A failure for one form file is logged with its name and the next
                                // file is tried.
                                ExportLogger.GetInstance().WriteToLog(Strings.ProcessNewPages(), Strings.ExportForWebpartSvr(), ex.Message, strSourceFileName);
                            }
                        }
                        }
                        catch (Exception ex)
                        {
                            // A failure before the file loop, such as reading the form file names,
                            // skips the rest of that package.
                            ExportLogger.GetInstance().WriteToLog(Strings.ProcessNewPages(), Strings.ExportForWebpartSvr(), ex.Message);
                        }
                    }
                    ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_FormWebpartStop());
                }
                #endregion

                #region Export LandingPageContent

                // The landing page section runs only when landingPage equals 0.
                if (ExportConfig.Webparts.landingPage == 0)
                {
                    try
                    {
                        ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_ExportLandingPageStarted());

                        // The web part records are collected by PushLandingPage through the ref
                        // argument; this method does not read them afterwards.
                        List<WebPartRecord> webPartIds = new List<WebPartRecord>();

                        // A failure while setting the status only logs and does not stop the
                        // landing page copy.
                        try
                        {
                            _SCResultInformation = Strings.ExportContent_StartingLandingPageHomePageContentExport();
                            _ExportingFile = SourceSiteSvr.GetUrl() + Strings.RootDefaultPage();
                            _ListID = TargetSiteSvr.GetUrl() + Strings.RootDefaultPage();

                            SetExportResultInformation();
                        }
                        catch (Exception ex)
                        {
                            ExportLogger.GetInstance().WriteToLog(Strings.ErrorClassName(), Strings.LogMsg00003(), ex.Message);
                        }

                        // Both lists start empty, so if the page is not pushed both counts stay 0
                        // and no result is recorded.
                        List<string> arLandingContents = new List<string>();
                        List<string> arTargetLandingContents = new List<string>();
                        // A source mode value of 1 or below skips the source file check; above 1,
                        // the source root default page must exist before anything is pushed.
                        if ((int)SourceSiteSvr.GetSettings().GetMode() <= 1 || SourceSiteSvr.FileExists(Strings.RootDefaultPage()))
                        {
                            // The target root default page is tried first; the Aspx variant is
                            // used only when it is missing, and if neither exists nothing is
                            // pushed.
                            if (TargetSiteSvr.FileExists(Strings.RootDefaultPage()))
                            {
                                arTargetLandingContents = TargetSiteSvr.PushLandingPage(SourceSiteSvr, TargetSiteSvr, SourceSiteSvr.GetUrl() + Strings.RootDefaultPage(), TargetSiteSvr.GetUrl() + Strings.RootDefaultPage(), 1, ref webPartIds, ref arLandingContents);
                                _ExportingFile = SourceSiteSvr.GetUrl() + Strings.RootDefaultPage();
                                _ListID = TargetSiteSvr.GetUrl() + Strings.RootDefaultPage();
                            }
                            else if (TargetSiteSvr.FileExists(Strings.RootDefaultPageAspx()))
                            {
                                // The source address is always the root default page; only the
                                // target address changes to the Aspx variant.
                                arTargetLandingContents = TargetSiteSvr.PushLandingPage(SourceSiteSvr, TargetSiteSvr, SourceSiteSvr.GetUrl() + Strings.RootDefaultPage(), TargetSiteSvr.GetUrl() + Strings.RootDefaultPageAspx(), 1, ref webPartIds, ref arLandingContents);
                                _ExportingFile = SourceSiteSvr.GetUrl() + Strings.RootDefaultPage();
                                _ListID = TargetSiteSvr.GetUrl() + Strings.RootDefaultPageAspx();
                            }
                        }

                        //Results for Landing page content
                        if (arTargetLandingContents != null && arTargetLandingContents.Count() > 0)
                        {
                            // Returned ids take priority and set resultMessageType to -1; the
                            // messages in arLandingContents are used only when no ids come back.
                            resultMessageType = -1;
                            // The landing page result uses the site URLs as asset URLs and empty
                            // file names, since the page is named in _ExportingFile and _ListID.
                            SourceAssetUrl = SourceSiteSvr.GetUrl();
                            TargetAssetUrl = TargetSiteSvr.GetUrl();

                            SourceFileName = "";
                            TargetFileName = "";

                            ErrorMessage = Strings.EmptyStr();
                            defaultApprovalState = Strings.EmptyStr();
                            LogInformation = Strings.EmptyStr();
                            ExceptionMessage = Strings.ExportErrorMessage();

                            StringBuilder ids = new StringBuilder();
                            foreach (string id in arTargetLandingContents)
                            {
                                ids.Append(id);
                                ids.AppendLine();
                            }

                            WarningMessage = ids.ToString();

                            SetErrorResult();
                        }
                        else if (arLandingContents != null && arLandingContents.Count() > 0)
                        {
                            // PushLandingPage can fill or replace this list through the ref
                            // argument; its entries are joined one per line.
                            StringBuilder result = new StringBuilder();
                            foreach (string res in arLandingContents)
                            {
                                result.Append(res);
                                result.AppendLine();
                            }

                            // The same marker rule as in the list section decides between warning
                            // and exception, and resultMessageType is 1 both ways.
                            bool stringSartsWithSvWpnewLine = false;
                            if (result.ToString().StartsWith(Strings.StrNewLine(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                stringSartsWithSvWpnewLine = true;
                            }
                            if (stringSartsWithSvWpnewLine)
                            {
                                resultMessageType = 1;
                                WarningMessage = result.ToString().Replace(Strings.StrNewLine(), "");
                                ExceptionMessage = "";
                            }
                            else
                            {
                                resultMessageType = 1;
                                ExceptionMessage = result.ToString();
                                WarningMessage = "";
                            }

                            // The remaining fields are set after the branch so no value from an
                            // earlier page reaches SetErrorResult.
                            SourceAssetUrl = SourceSiteSvr.GetUrl();
                            TargetAssetUrl = TargetSiteSvr.GetUrl();
                            SourceFileName = "";
                            TargetFileName = "";

                            ErrorMessage = Strings.EmptyStr();
                            defaultApprovalState = Strings.EmptyStr();
                            LogInformation = Strings.EmptyStr();

                            SetErrorResult();
                        }

                        try
                        {
                            // The link rewrite runs even when no copy was made, as long as the
                            // client is connected.
                            if (ViewUpdater != null && ViewUpdater.IsConnected)
                            {
                                string fileDirName = string.Empty;
                                Uri uri = new Uri(SourceSiteSvr.GetUrl());
                                fileDirName = uri.LocalPath;
                                if (string.IsNullOrEmpty(fileDirName.Trim()))
                                {
                                    fileDirName = Strings.RootPath();
                                }
                                if (fileDirName != null && fileDirName != string.Empty)
                                {
                                    try
                                    {
                                        // The rewrite always uses the target site URL joined with
                                        // the root default page, even when the Aspx variant was
                                        // pushed above.
                                        ViewUpdater.ReplaceWebPageLinks(fileDirName, TargetSiteSvr.GetUrl() + Strings.RootDefaultPage());
                                        ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.ExportContent_LandingPageMethod(), Strings.MsgTXTExportContent_LandingPageSiteUserSync());
                                    }
                                    catch (Exception ex)
                                    {
                                        ExportLogger.GetInstance().WriteToLog(Strings.ErrorClassName(), Strings.ExportContent_LogMsg00013(), ex.Message);
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            ExportLogger.GetInstance().WriteToLog(Strings.ErrorClassName(), Strings.ExportContent_LogMsg00014(), ex.Message);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any other failure in the landing page section is logged and the
                        // section's stop entry is still written.
                        ExportLogger.GetInstance().WriteToLog(Strings.ProcessNewPages(), Strings.ExportContent_LandingPageError(), ex.Message);
                    }

                    ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_ExportingLandingPageStop());
                }

                #endregion

                #region Export Webpart Content on Other Pages
                // The other-pages section runs only when pageWebparts equals 0 and handles every
                // record of every package in webpackages.
                if (ExportConfig.Webparts.pageWebparts == 0)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_StartingContentOnOtherPages());
                    // Each record gets its own try, so a failure on one page is logged and the
                    // next record in the same package still runs.
                    foreach (MigrationGroup package in webpackages)
                    {
                        foreach (MigrationRecord webPart in package.Records)
                        {
                            try
                            {
                                // The second argument is the list URL, the root path value and the
                                // page URL joined together; the target manager below is built the
                                // same way from the target URLs.
                                DocumentFile srcManager = package.Source.GetWebPartManager(
                                                                    webPart.SourcePageUrl
                                                                     , webPart.SourceListUrl + Strings.RootPath() +
                                                                    webPart.SourcePageUrl);

                                DocumentFile targetManager = package.Target.GetWebPartManager(
                                                                    webPart.TargetPageUrl,
                                                                    webPart.TargetListUrl + Strings.RootPath() +
                                                                    webPart.TargetPageUrl);

                                // The record's approval, status, title, date and user values are
                                // copied into shared instance fields, so they hold this record's
                                // values for the rest of this iteration.
                                FieldMappingSource = package.Source;
                                SiteSettings = package.Target;
                                approvalStatus = webPart.ApprovalStatus;
                                approvalAuthor = webPart.ApprovalAuthor;
                                itemStatus = webPart.ItemStatus;
                                defaultWebTitle = webPart.WebTitle;
                                defaultListTitle = webPart.ListTitle;
                                itemCreated = webPart.Created;
                                itemAuthor = webPart.Author;
                                itemModified = webPart.Modified;
                                itemEditor = webPart.Editor;
                                itemCheckInComment = webPart.CheckInComment;

                                // Copying and result recording need a loaded source page; when
                                // loading fails, the link rewrite, check-in and metadata steps
                                // below still run.
                                if (srcManager != null && srcManager.LoadSuccess())
                                {
                                    // Whether the source page has a page sequence is read once and
                                    // used both before and after the copy.
                                    bool wpSeqGrt1 = srcManager.HasPageSequence();
                                    string wpseq = string.Empty;

                                    // The sequence value is read only when the target request mode
                                    // is above 1, the page has a sequence, and the meta content
                                    // has a non-null StrPageFilePath entry; otherwise wpseq stays
                                    // empty.
                                    if ((int)package.Target.GetWebResource().RequestManager.GetRequestMode() > 1)
                                    {
                                        if (wpSeqGrt1 && srcManager.HtmlMetaContent().ContainsKey(Strings.StrPageFilePath()) &&
                                            srcManager.HtmlMetaContent()[Strings.StrPageFilePath()] != null)
                                        {
                                            wpseq = srcManager.HtmlMetaContent()[Strings.StrPageFilePath()].ToString();
                                        }
                                    }

                                    // The message list is passed by reference here, unlike in the
                                    // list section, so RetrieveFileID can fill it with messages
                                    // for the else branch below.
                                    List<WebPartRecord> usr = new List<WebPartRecord>();
                                    List<string> lstUsr = new List<string>();
                                    _SCResultInformation = Strings.ExportContent_CopyingWebpartContents();
                                    SetExportResultInformation();
                                    // wpseq is passed by reference, so the value written to the
                                    // target field below is whatever RetrieveFileID leaves in it;
                                    // webPartAction is passed as an int.
                                    List<string> fileids = targetManager.RetrieveFileID(srcManager, ref usr, ref wpseq, (int)ExportConfig.Webparts.webPartAction, ref lstUsr);

                                    // The sequence is written back under the same mode and page
                                    // sequence conditions used when it was read.
                                    if ((int)package.Target.GetWebResource().RequestManager.GetRequestMode() > 1)
                                    {
                                        if (wpSeqGrt1)
                                        {
                                            // A separate client context is opened on the target
                                            // web URL just for this update, and it is disposed in
                                            // the innermost finally below.
                                            ClientContext tgtSiteContext = ClientContextFactory2.CreateContext(package.Target.GetWebResource().GetUrl());
                                            List targetList = null;
                                            bool blnVersion = false;
                                            bool blnMVersion = false;
                                            // The try and finally make sure versioning is restored
                                            // and the context is disposed even when the field
                                            // update fails.
                                            try
                                            {
                                                // One ExecuteQuery loads both the web and the target
                                                // list, found by the package's list id, so the
                                                // current versioning flags can be read.
                                                tgtSiteContext.Load(tgtSiteContext.Web);
                                                targetList = tgtSiteContext.Web.Lists.GetById(package.Target.GetListId());
                                                tgtSiteContext.Load(targetList);
                                                tgtSiteContext.ExecuteQuery();
                                                blnVersion = targetList.EnableVersioning;
                                                blnMVersion = targetList.EnableMinorVersions;
                                                // Versioning is turned off only if it was on, e.g. a
                                                // list with major versions on and minor off has both
                                                // turned off and both restored to true and false
                                                // later.
                                                if (blnVersion || blnMVersion)
                                                {
                                                    targetList.EnableVersioning = false;
                                                    targetList.EnableMinorVersions = false;
                                                    targetList.Update();
                                                    tgtSiteContext.ExecuteQuery();
                                                }
                                                // The target file is looked up by the target
                                                // manager's server-relative URL, and its list item
                                                // is loaded in the same query.
                                                Microsoft.SharePoint.Client.File targetFile =
                                                tgtSiteContext.Web.GetFileByServerRelativeUrl(targetManager.GetUrl());
                                                tgtSiteContext.Load(targetFile);
                                                tgtSiteContext.Load(targetFile.ListItemAllFields);
                                                tgtSiteContext.ExecuteQuery();
                                                Microsoft.SharePoint.Client.ListItem targetFileValues = targetFile.ListItemAllFields;
                                                // The sequence value is written to the item field
                                                // named by StrPageFilePath, and a further
                                                // ExecuteQuery sends the update.
                                                targetFileValues[Strings.StrPageFilePath()] = wpseq;
                                                targetFileValues.Update();
                                                tgtSiteContext.ExecuteQuery();
                                            }
                                            finally
                                            {
                                                try
                                                {
                                                    // The flags stay false if a query failed before they
                                                    // were read, so the list is changed back only when
                                                    // it was actually changed above.
                                                    if (blnVersion || blnMVersion)
                                                    {
                                                        targetList.EnableVersioning = blnVersion;
                                                        targetList.EnableMinorVersions = blnMVersion;
                                                        targetList.Update();
                                                        tgtSiteContext.ExecuteQuery();
                                                    }
                                                }
                                                finally
                                                {
                                                    // The context is disposed last, after the restore
                                                    // attempt, even if the restore throws.
                                                    if (tgtSiteContext != null)
                                                    {
                                                        tgtSiteContext.Dispose();
                                                    }
                                                }
                                            }
                                        }
                                    }

                                    // Returned ids set resultMessageType to -1 and become the
                                    // warning text; the message list is used only when no ids come
                                    // back.
                                    if (fileids != null && fileids.Count() > 0)
                                    {
                                        resultMessageType = -1;
                                        _ExportingFile = srcManager.GetViewUrl();
                                        _ListID = targetManager.GetViewUrl();

                                        // For these pages the asset URLs are the web URLs of the
                                        // two managers and the file names are the record's page
                                        // URLs.
                                        SourceAssetUrl = srcManager.GetWebResource().GetUrl();
                                        TargetAssetUrl = targetManager.GetWebResource().GetUrl();
                                        SourceFileName = webPart.SourcePageUrl;
                                        TargetFileName = webPart.TargetPageUrl;

                                        ErrorMessage = Strings.EmptyStr();
                                        defaultApprovalState = Strings.EmptyStr();
                                        LogInformation = Strings.EmptyStr();
                                        ExceptionMessage = Strings.ExportErrorMessage();

                                        StringBuilder result = new StringBuilder();
                                        foreach (string id in fileids)
                                        {
                                            result.Append(id);
                                            result.AppendLine();
                                        }

                                        WarningMessage = result.ToString();

                                        SetErrorResult();
                                    }
                                    else if (lstUsr != null && lstUsr.Count() > 0)
                                    {
                                        // The messages are joined one per line and split into
                                        // warning or exception text by the same StrNewLine marker
                                        // rule as the other sections.
                                        StringBuilder result = new StringBuilder();
                                        foreach (string id in lstUsr)
                                        {
                                            result.Append(id);
                                            result.AppendLine();
                                        }
                                        bool stringSartsWithSvWpnewLine = false;
                                        if (result.ToString().StartsWith(Strings.StrNewLine(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            stringSartsWithSvWpnewLine = true;
                                        }
                                        if (stringSartsWithSvWpnewLine)
                                        {
                                            resultMessageType = 1;
                                            WarningMessage = result.ToString().Replace(Strings.StrNewLine(), "");
                                            ExceptionMessage = "";
                                        }
                                        else
                                        {
                                            resultMessageType = 1;
                                            ExceptionMessage = result.ToString();
                                            WarningMessage = "";
                                        }
                                        // The user name is returned through the ref argument and
                                        // is used only when the permission check fails.
                                        string strUser = string.Empty;
                                        if (!targetManager.PermissionToUsers(srcManager, ref strUser))
                                        {
                                            // With an empty or whitespace warning the text becomes
                                            // prefix, user and suffix; otherwise delimiter, user
                                            // and suffix are added after the existing warning.
                                            // This check runs only in this branch, not when ids
                                            // came back.
                                            WarningMessage = string.IsNullOrEmpty(WarningMessage.Trim()) ? Strings.PermissionErrorPrefix() + strUser + Strings.PermissionErrorSuffix() : WarningMessage + Strings.PermissionErrorDelimiter() + strUser + Strings.PermissionErrorSuffix();
                                        }

                                        _ExportingFile = srcManager.GetViewUrl();
                                        _ListID = targetManager.GetViewUrl();

                                        SourceAssetUrl = srcManager.GetWebResource().GetUrl();
                                        TargetAssetUrl = targetManager.GetWebResource().GetUrl();
                                        SourceFileName = webPart.SourcePageUrl;
                                        TargetFileName = webPart.TargetPageUrl;

                                        ErrorMessage = Strings.EmptyStr();
                                        defaultApprovalState = Strings.EmptyStr();
                                        LogInformation = Strings.EmptyStr();

                                        SetErrorResult();
                                    }
                                }
                                // This try keeps a failed link rewrite from stopping the check-in
                                // and metadata steps that follow.
                                try
                                {
                                    // The rewrite runs only when the source manager's resource
                                    // type equals SPWebResource, with case ignored, and the client
                                    // is connected.
                                    if (srcManager.GetResourceTypeName().Equals(Strings.SPWebResource(), StringComparison.InvariantCultureIgnoreCase) && ViewUpdater != null && ViewUpdater.IsConnected)
                                    {
                                        string fileDirName = string.Empty;
                                        Uri uri = new Uri(package.Source.GetWebResource().GetUrl());
                                        fileDirName = uri.LocalPath;
                                        if (string.IsNullOrEmpty(fileDirName.Trim()))
                                        {
                                            fileDirName = Strings.RootPath();
                                        }
                                        if (fileDirName != null && fileDirName != string.Empty)
                                        {
                                            try
                                            {
                                                // Links are rewritten on the target manager's view
                                                // URL, under the directory taken from the package's
                                                // source web URL.
                                                ViewUpdater.ReplaceWebPageLinks(fileDirName, targetManager.GetViewUrl());
                                            }
                                            catch (Exception serr)
                                            {
                                                ExportLogger.GetInstance().WriteToLog(Strings.ErrorClassName(), Strings.ExportContent_LogMsg00015(), serr.Message);
                                            }
                                        }
                                    }
                                }
                                catch (Exception serr)
                                {
                                    ExportLogger.GetInstance().WriteToLog(Strings.SiteUserClassName(), Strings.ExportContent_LogMsg00016(), serr.Message);
                                }
                                try
                                {
                                    // The target status is reset before the checked-out test; a
                                    // checked-out target file is then checked in as a major
                                    // version with an empty comment.
                                    targetManager.ResetStatus();
                                    if (targetManager.IsCheckedOut())
                                    {
                                        targetManager.CheckIn("", Pelvera.SharePoint.Remoting.RequestManagement.CheckInType.MajorCheckIn);
                                    }
                                }
                                catch (Exception serr)
                                {
                                    ExportLogger.GetInstance().WriteToLog(Strings.ErrorClassName(), Strings.ExportContent_LogMsg00017(), serr.Message);
                                }

                                try
                                {
                                    // File metadata is synced only when the target manager reports
                                    // pending metadata, and only after the check-in attempt above.
                                    if (targetManager.HasPendingMetadata())
                                    {
                                        SyncFileMetadata(targetManager);
                                    }
                                }
                                catch (Exception serr)
                                {
                                    ExportLogger.GetInstance().WriteToLog(Strings.ErrorClassName(), Strings.ExportContent_LogMsg00018(), serr.Message);
                                }
                            }
                            catch (Exception ex)
                            {
                                // Any failure for this record that the inner catches do not take,
                                // such as building the managers, is logged and the next record
                                // runs.
                                ExportLogger.GetInstance().WriteToLog(Strings.ProcessNewPages(), Strings.ExportContent_ErrorWhileCopyingNPStr(), ex.Message);
                            }
                        }
                    }

                    // The stop entry marks the end of the last section; after it the method
                    // returns.
                    ExportLogger.GetInstance().WriteToLog(Strings.StrClassName(), Strings.StrMethodName(), Strings.ExportContent_StopingContentOnOtherPages());
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Failures outside the sections' own catches end up here and are only logged; the
                // method does not rethrow them.
                ExportLogger.GetInstance().WriteToLog(Strings.ProcessNewPages(), Strings.StrMethodName(), ex.Message);
            }
        }

        #endregion

    }
}
