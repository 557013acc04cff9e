/*
 * Migrates one site's settings, features and web parts from a source site to a destination site,
 * then queues any subsite work. ProcessSites drives everything in a fixed order. It resets the
 * per-run collections, records URL maps, extracts web parts and activates features, where a
 * blocking failure ends the run. It then imports lists and pages or only permissions, then the
 * home page, then four web-part passes that read the group lists, and finally queues a subsite
 * task. Results go through shared report fields (reportStatus, reportMessage, reportDetails and
 * the URL, site and item fields), which each path fills before calling AddReportEntry. Logging
 * goes through the two LogProcess overloads.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.Model.WebParts;
using SP = Microsoft.SharePoint.Client;

namespace App.Migration {
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost {

        /// <summary>
        /// Any exception is caught at the bottom and only logged, so callers never see a failure
        /// from here. The run can also stop early when feature activation returns false or when the
        /// list and page import returns ProcessState.Break. In either early exit, the web-part
        /// passes and subsite queueing are skipped.
        /// </summary>
        private void ProcessSites(global::ExportRequest source, global::ExportRequest destination) {
            try {
                // The group lists and the document set map are recreated on each call, so groups
                // gathered for an earlier site cannot reach this site's web-part passes.
                documentSetColumns = new Dictionary<DocumentSetRef, ColumnDefinition>();
                listViewGroups = new List<MigrationGroup>();
                formGroups = new List<MigrationGroup>();
                pageGroups = new List<MigrationGroup>();

                ConnectionSettings = source;

                // Both maps are keyed by the destination URL. The parent map gets an entry only
                // when the source is not a root site.
                rootSiteMap.Add(destination.GetUrl(), source.GetRootUrl());
                if (!source.IsRootSite()) {
                    parentSiteMap.Add(destination.GetUrl(), source.GetParentUrl());
                }

                ExtractWebParts(source, destination, source.GetUrl(), destination.GetUrl());

                // The flag is set on every call rather than left from a previous site: it is off
                // for 2007-family sources and on for any other version family.
                if (source.GetServerInfo().GetVersionFamily() == SPVersionFamily.SPVersion2007) {
                    ExportConfig.appendCustomCamlQuery = false;
                }
                else {
                    ExportConfig.appendCustomCamlQuery = true;
                }

                InitializeExportDecisions();

                SkipWorkflow = false;
                // Clearing stopRequested here means a stop flag left over from an earlier run does
                // not cut this site short.
                stopRequested = false;

                migratedLists = new List<string>();
                migratedLibraries = new List<string>();
                migratedFolders = new List<string>();
                migratedFiles = new List<string>();
                migratedPages = new List<string>();

                // A false result comes from a failed web feature activation or a failed
                // feature-list fetch. It ends this site before any lists, pages or web parts are
                // touched.
                if (!ActivateSiteAndWebFeatures(source, destination)) {
                    return;
                }

                // Lists and pages are imported when list import is on or when either the master
                // page or the theme option is 0. Otherwise only group permissions are migrated,
                // with ItemLookup pointed at the destination first.
                if (ExportConfig.SiteOptions.ImportList || ExportConfig.WebPageOption.MasterPageOption == 0 || ExportConfig.WebPageOption.ThemeOption == 0) {
                    if (ImportListsAndPages(source, destination) == ProcessState.Break) {
                        return;
                    }
                }
                else {
                    ItemLookup = destination;
                    MigrateGroupPermissions();
                }
                LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.ListsProcessed());

                // Both servers must report a version family whose numeric value is above 1, and
                // HomePageOption must be 0. If either side reports value 1, the home page step is
                // skipped.
                if ((int)source.GetServerInfo().GetVersionFamily() > 1 && (int)destination.GetServerInfo().GetVersionFamily() > 1 && ExportConfig.WebPageOption.HomePageOption == 0) {
                    MigrateHomePage(source, destination);
                }

                // A value of 0 enables each pass. The passes run in this order: list view pages,
                // forms, landing page, publishing pages. The list view pass is also skipped when
                // existing web parts are set to Retain.
                if (ExportConfig.Webparts.option == 0) {
                    LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.WebPartsStarted());
                    if (ExportConfig.Webparts.listViewWebparts == 0 && ExportConfig.Webparts.webPartAction != ExistingWebpartSettings.Retain) {
                        MigrateListViewPageWebParts(source, destination);
                    }
                    if (ExportConfig.Webparts.formWebparts == 0) {
                        MigrateFormPageWebParts();
                    }
                    if (ExportConfig.Webparts.landingPage == 0) {
                        MigrateLandingPageWebParts(source, destination);
                    }
                    if (ExportConfig.Webparts.pageWebparts == 0) {
                        MigratePublishingPageWebParts();
                    }
                }

                // The groups are dropped once every pass has read them, before subsite work is
                // queued.
                listViewGroups = new List<MigrationGroup>();
                formGroups = new List<MigrationGroup>();
                pageGroups = new List<MigrationGroup>();

                // Subsites are queued only from the top-level request with the all-sites option
                // on. A 2007-family source with a non-null subsite list queues a FileCollector as
                // request type 0. Every other case queues an ImportSiteTask as request type 1.
                if (ExportConfig.SiteOptions.ImportAllSitesAndSites && isTopLevelRequest) {
                    if (source.GetSubSites() != null && source.GetServerInfo().GetVersionFamily() == SPVersionFamily.SPVersion2007) {
                        FileCollector collector = new FileCollector(this, source.GetSubSites(), source, destination);
                        source.RequestManager.QueueRequest((RequestType)0, collector, false, "");
                    }
                    else {
                        ImportSiteTask siteTask = new ImportSiteTask(this, source, destination);
                        source.RequestManager.QueueRequest((RequestType)1, siteTask, false, "");
                    }
                }
            }
            catch (Exception ex) {
                LogProcess(Strings.ErrorCategory(), Strings.ProcessSitesErrorSource(), ex.Message);
            }
        }

        /// <summary>
        /// Returns whether the site migration may go on. It returns false in only two cases, both
        /// on the connected ViewUpdater route: a web feature fails to activate with non-empty
        /// failure text, or the feature-id list comes back null with error text. An exception is
        /// logged and reported with status 0 but leaves the returned value unchanged.
        /// </summary>
        private bool ActivateSiteAndWebFeatures(global::ExportRequest source, global::ExportRequest destination) {
            bool canContinue = true;
            try {
                if (ExportConfig.SiteOptions.ActivateFeature) {
                    List<string> webFeatures = source.GetWebFeatures();
                    List<string> siteFeatures = source.GetSiteFeatures();
                    // When both feature lists are empty, the method logs once and returns true.
                    if (webFeatures.Count > 0 || siteFeatures.Count > 0) {
                        // There are three routes. A connected ViewUpdater activates features
                        // itself. A ViewUpdater set to use the web service posts SOAP requests
                        // through PostFeatureActivation. Anything else, including a null
                        // ViewUpdater, only logs that the feature service is unavailable.
                        if (ViewUpdater != null && ViewUpdater.IsConnected) {
                            string error = string.Empty;
                            // GetFeatureIds fills error on failure. A null array with empty error
                            // text falls through to the end and still returns true.
                            string[] availableFeatures = ViewUpdater.GetFeatureIds(ref error);
                            if (availableFeatures != null) {
                                // Site features are not checked against availableFeatures. Ones
                                // already active at the destination URL are logged and skipped. A
                                // false from ActivateSiteFeature is passed over without a report
                                // entry and does not stop the loop.
                                foreach (string featureId in siteFeatures) {
                                    if (destination.IsFeatureActive(featureId, destination.GetUrl())) {
                                        LogProcess(Strings.ErrorCategory(), Strings.ProcessSitesSource(), Strings.FeatureAlreadyActiveMessage());
                                        continue;
                                    }
                                    if (ViewUpdater.ActivateSiteFeature(featureId)) {
                                        LogProcess(Strings.ErrorCategory(), Strings.ProcessSitesSource(), new object[] { Strings.FeatureActivatedMessage(), featureId });
                                        ReportFeatureResult(source, destination, featureId, 0, Strings.SiteFeatureActivated(), "");
                                    }
                                }

                                // Each web feature must be listed in availableFeatures (exact
                                // string match) and not already active. A failure with text
                                // reports status -1 and breaks out, so later features are never
                                // tried. For example, with features [A, B, C] where B fails with a
                                // message, A is activated, B is reported, C is skipped, and the
                                // method returns false.
                                foreach (string featureId in webFeatures) {
                                    if (!availableFeatures.Contains(featureId)) {
                                        LogProcess(Strings.ErrorCategory(), Strings.ProcessSitesSource(), new object[] { Strings.FeatureNotFoundMessage(), featureId });
                                        continue;
                                    }
                                    if (destination.IsFeatureActive(featureId, destination.GetUrl())) {
                                        LogProcess(Strings.ErrorCategory(), Strings.ProcessSitesSource(), Strings.FeatureAlreadyActive());
                                        continue;
                                    }
                                    string failure = string.Empty;
                                    if (ViewUpdater.ActivateWebFeature(featureId, ref failure)) {
                                        LogProcess(Strings.ErrorCategory(), Strings.ProcessSitesSource(), new object[] { Strings.FeatureActivatedMessage(), featureId });
                                        ReportFeatureResult(source, destination, featureId, 0, Strings.WebFeatureActivated(), "");
                                        continue;
                                    }
                                    // A failed activation with empty failure text is skipped
                                    // silently and the loop moves to the next feature.
                                    if (string.IsNullOrEmpty(failure)) {
                                        continue;
                                    }
                                    ReportFeatureResult(source, destination, featureId, -1, Strings.FeatureActivationFailed(), failure);
                                    LogProcess(Strings.ErrorCategory(), Strings.ProcessSitesSource(), new object[] { Strings.FeatureActivationFailedMessage(), failure });
                                    canContinue = false;
                                    break;
                                }
                            }
                            else if (!string.IsNullOrEmpty(error)) {
                                ReportFeatureResult(source, destination, "", -1, Strings.FeatureActivationFailed(), error);
                                LogProcess(Strings.ErrorCategory(), Strings.ProcessSitesSource(), new object[] { Strings.FeatureListErrorMessage(), error });
                                canContinue = false;
                            }
                        }
                        else if (ViewUpdater != null && ViewUpdater.UseWebService) {
                            // On this route every feature gets its own POST, site-scoped features
                            // first. PostFeatureActivation only logs its errors, so this route
                            // always returns true.
                            foreach (string featureId in siteFeatures) {
                                if (!destination.IsFeatureActive(featureId, destination.GetUrl())) {
                                    PostFeatureActivation(destination, featureId, true);
                                    continue;
                                }
                                LogProcess(Strings.ErrorCategory(), Strings.ActivateFeatureSource(), new object[] { Strings.FeatureAlreadyActive(), featureId });
                            }
                            // PreparePublishing runs before any web feature is posted, and only
                            // when the publishing feature id is among the web features.
                            if (webFeatures.Contains(Strings.PublishingFeatureId())) {
                                destination.PreparePublishing();
                            }
                            foreach (string featureId in webFeatures) {
                                if (!destination.IsFeatureActive(featureId, destination.GetUrl())) {
                                    PostFeatureActivation(destination, featureId, false);
                                    continue;
                                }
                                LogProcess(Strings.ErrorCategory(), Strings.ActivateFeatureSource(), new object[] { Strings.FeatureAlreadyActive(), featureId });
                            }
                        }
                        else {
                            LogProcess(Strings.ErrorCategory(), Strings.ProcessSitesSource(), new object[] { Strings.FeatureServiceUnavailable(), Strings.FeatureServiceUnavailableDetail() });
                        }
                    }
                    else {
                        LogProcess(Strings.ErrorCategory(), Strings.ProcessSitesSource(), Strings.NoFeaturesToActivate());
                    }
                }
            }
            catch (Exception ex) {
                // The report entry uses an empty feature id and status 0.
                LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), new object[] { Strings.FeatureActivationError(), ex.Message });
                ReportFeatureResult(source, destination, "", 0, Strings.FeatureActivationFailed(), ex.Message);
            }
            return canContinue;
        }

        /// <summary>
        /// Sends one SOAP activation request to the destination's features service and hands the
        /// raw response text to ExtractResponseValue. The site-scope envelope is formatted with
        /// three values (URL, feature id, scope) and the web envelope with two. Credentials and
        /// authentication both come from ClientContextFactory2. Any exception is logged with the
        /// feature id and is not rethrown.
        /// </summary>
        private void PostFeatureActivation(global::ExportRequest destination, string featureId, bool siteScope) {
            HttpWebRequest request = null;
            HttpWebResponse response = null;
            try {
                request = (HttpWebRequest)WebRequest.Create(destination.GetServiceBaseUrl() + Strings.FeaturesServicePath());
                request.ContentType = Strings.XmlContentType();
                request.Headers.Add(Strings.SoapActionHeader(), Strings.XmlContentType());
                request.Method = Strings.PostMethod();
                request.Credentials = ClientContextFactory2.GetCredentials();
                ClientContextFactory2.ApplyAuthentication(request);
                string envelope = siteScope
                    ? string.Format(Strings.ActivateSiteFeatureEnvelope(), destination.GetUrl(), featureId, Strings.SiteFeatureScope())
                    : string.Format(Strings.ActivateWebFeatureEnvelope(), destination.GetUrl(), featureId);
                // Encoding first gives the byte count that ContentLength must match. For non-ASCII
                // text it can be larger than the character count.
                byte[] body = Encoding.UTF8.GetBytes(envelope);
                request.ContentLength = body.Length;
                using (Stream requestStream = request.GetRequestStream()) {
                    requestStream.Write(body, 0, body.Length);
                }
                // GetResponse throws a WebException on an HTTP error status, so failed activations
                // end up in the catch below.
                response = (HttpWebResponse)request.GetResponse();
                StreamReader reader = new StreamReader(response.GetResponseStream());
                ExtractResponseValue(reader.ReadToEnd());
            }
            catch (Exception ex) {
                LogProcess(Strings.ErrorCategory(), Strings.ActivateFeatureSource(), new object[] { featureId, ex.Message });
            }
            finally {
                // The response is closed even when reading or ExtractResponseValue throws.
                if (response != null) {
                    response.Close();
                }
            }
        }

        /// <summary>
        /// Migrates web parts on the list view pages gathered in listViewGroups. Each group has its
        /// own try, so one failing page is logged as a warning and the rest still run. A null
        /// listViewGroups logs an error. The completion line is logged on every path.
        /// </summary>
        private void MigrateListViewPageWebParts(global::ExportRequest source, global::ExportRequest destination) {
            try {
                LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.ListViewWebPartsStarted());
                currentOperation = Strings.MigratingListViewWebParts();
                UpdateStatus();
                if (listViewGroups != null) {
                    foreach (MigrationGroup group in listViewGroups) {
                        try {
                            // The source site's default page is skipped here (case-insensitive URL
                            // match), since the landing page pass handles that page.
                            if (string.Equals(group.SourcePageUrl, source.GetUrl() + Strings.DefaultPagePath(), StringComparison.InvariantCultureIgnoreCase)) {
                                continue;
                            }
                            XmlNode webPartsXml = group.Source.GetWebPartsXml(group.SourcePageUrl);
                            currentOperation = Strings.MigratingWebPartsPrefix() + group.Source.GetTitle() + Strings.MigratingWebPartsSuffix();
                            reportSourceUrl = group.SourcePageUrl;
                            reportDestinationUrl = group.DestinationPageUrl;
                            UpdateStatus();
                            // Pages whose web-part XML has one child node or fewer are skipped
                            // without a report entry. For example, XML with exactly one child is
                            // skipped.
                            if (!webPartsXml.HasChildNodes || webPartsXml.ChildNodes.Count <= 1) {
                                continue;
                            }

                            List<WebPartRecord> webParts = new List<WebPartRecord>();
                            // Removes the destination site URL from the page URL. For site URL S
                            // and page URL S + "/Lists/T/AllItems.aspx", this leaves
                            // "/Lists/T/AllItems.aspx".
                            string pagePath = group.DestinationPageUrl.Replace(group.Destination.GetRequest().GetUrl(), "");
                            LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), new object[] { Strings.ListViewPageMessage(), pagePath });

                            List<string> warnings = new List<string>();
                            string existingWebParts = string.Empty;
                            // With action 0 the existing destination web parts are read and named
                            // in the warning text. With Replace, only a replacing note is recorded
                            // and logged.
                            if (ExportConfig.Webparts.webPartAction == 0) {
                                existingWebParts = destination.GetExistingWebParts(pagePath);
                                if (string.IsNullOrEmpty(existingWebParts)) {
                                    warnings.Add(Strings.AddingWebParts());
                                }
                                else {
                                    warnings.Add(Strings.AddingWebPartsPrefix() + existingWebParts);
                                }
                            }
                            else if (ExportConfig.Webparts.webPartAction == ExistingWebpartSettings.Replace) {
                                if (string.IsNullOrEmpty(existingWebParts)) {
                                    warnings.Add(Strings.ReplacingWebParts());
                                }
                                else {
                                    warnings.Add(Strings.ReplacingWebPartsPrefix() + existingWebParts);
                                }
                                LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.ReplaceWebPartsMessage());
                            }

                            // Errors take precedence: any error gives a status -1 entry with the
                            // errors joined one per line. Otherwise a non-empty warnings list
                            // gives a status 1 entry. Because action 0 and Replace each add a
                            // warning, every error-free page under those actions gets a warning
                            // entry.
                            List<string> errors = group.Destination.MigrateWebParts(group.Source.GetRequest(), destination, group.SourcePageUrl, group.DestinationPageUrl, webPartsXml, ref webParts);
                            if (errors != null && errors.Count > 0) {
                                reportStatus = -1;
                                reportSourceSite = group.Source.GetFullUrl();
                                reportDestinationSite = group.Destination.GetFullUrl();
                                reportSourceUrl = group.SourcePageUrl;
                                reportDestinationUrl = group.DestinationPageUrl;
                                reportSourceItem = "";
                                reportDestinationItem = "";
                                // Every shared report field is assigned before AddReportEntry, so
                                // values from an earlier entry are not carried into this one.
                                SetNotApplicableDefaults();
                                reportMessage = Strings.WebPartsMigrationFailed();
                                reportDetails = JoinLines(errors);
                                AddReportEntry();
                            }
                            else if (warnings.Count > 0) {
                                SetWarningResult(JoinLines(warnings));
                                reportSourceSite = group.Source.GetFullUrl();
                                reportDestinationSite = group.Destination.GetFullUrl();
                                reportSourceUrl = group.SourcePageUrl;
                                reportDestinationUrl = group.DestinationPageUrl;
                                reportSourceItem = "";
                                reportDestinationItem = "";
                                SetNotApplicableDefaults();
                                AddReportEntry();
                            }
                            LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.ListViewWebPartsMigrated());

                            // Views are updated after the web parts. GetViewPath throws on a
                            // malformed URL, which the outer catch takes. UpdateViews failures are
                            // caught separately. Both only log warnings.
                            try {
                                if (ViewUpdater != null && ViewUpdater.IsConnected) {
                                    string viewPath = GetViewPath(group.Source.GetRequest().GetUrl());
                                    if (!string.IsNullOrEmpty(viewPath)) {
                                        try {
                                            ViewUpdater.UpdateViews(viewPath, group.DestinationPageUrl);
                                            LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), new object[] { Strings.ListViewWebPartsMigrated(), Strings.ViewsUpdated() });
                                        }
                                        catch (Exception ex) {
                                            LogProcess(Strings.WarningCategory(), Strings.ListViewUpdateSource(), ex.Message);
                                        }
                                    }
                                }
                            }
                            catch (Exception ex) {
                                LogProcess(Strings.WarningCategory(), Strings.ListViewViewsSource(), ex.Message);
                            }
                        }
                        catch (Exception ex) {
                            LogProcess(Strings.WarningCategory(), Strings.ListViewWebPartErrorFormat(), new object[] { ex.Message, group.SourcePageUrl, group.DestinationPageUrl });
                        }
                    }
                }
                else {
                    LogProcess(Strings.ErrorCategory(), Strings.ListViewWebPartsSource(), Strings.NoListViewPages());
                }
            }
            catch (Exception ex) {
                LogProcess(Strings.ErrorCategory(), Strings.ListViewWebPartsSource(), ex.Message);
            }
            LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.ListViewWebPartsCompleted());
        }

        /// <summary>
        /// Migrates web parts on list form pages for each form group. Unsafe updates are enabled on
        /// the destination first. Forms are paired by name, and forms found only on the destination
        /// are never visited. There is no try here, so an exception leaves this pass and reaches
        /// ProcessSites' handler, which skips the remaining passes and subsite queueing.
        /// </summary>
        private void MigrateFormPageWebParts() {
            LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.FormWebPartsStarted());
            currentOperation = Strings.MigratingFormWebParts();
            UpdateStatus();
            currentOperation = Strings.MigratingFormWebParts();
            UpdateStatus();
            foreach (MigrationGroup group in formGroups) {
                reportSourceUrl = group.Source.GetFullUrl();
                reportDestinationUrl = group.Destination.GetFullUrl();
                UpdateStatus();
                group.Destination.GetRequest().RequestManager.SetAllowUnsafeUpdates(true);
                List<string> sourceForms = group.Source.GetFormNames();
                List<string> destinationForms = group.Destination.GetFormNames();
                foreach (string form in sourceForms) {
                    string sourceFormUrl = group.Source.GetFullUrl() + Strings.FormPathSeparator() + form;
                    // A source form with no same-named form at the destination is skipped.
                    if (!destinationForms.Contains(form)) {
                        continue;
                    }
                    string destinationFormUrl = group.Destination.GetFullUrl() + Strings.FormPathSeparator() + form;
                    reportSourceUrl = sourceFormUrl;
                    reportDestinationUrl = destinationFormUrl;
                    UpdateStatus();
                    XmlNode webPartsXml = group.Source.GetWebPartsXml(sourceFormUrl);
                    // As in the list view pass, a null web-part XML or one with at most one child
                    // node means the form is skipped.
                    if (webPartsXml == null || !webPartsXml.HasChildNodes || webPartsXml.ChildNodes.Count <= 1) {
                        continue;
                    }

                    LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.FormWebPartsStarted());
                    string pagePath = group.DestinationPageUrl.Replace(group.Destination.GetRequest().GetUrl(), "");
                    LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), new object[] { Strings.FormPageMessage(), pagePath });

                    List<WebPartRecord> webParts = new List<WebPartRecord>();
                    List<string> errors = group.Destination.MigrateWebParts(group.Source.GetRequest(), group.Destination.GetRequest(), sourceFormUrl, destinationFormUrl, webPartsXml, ref webParts);
                    // Only errors produce a report entry in this pass, because no warnings are
                    // collected here.
                    if (errors != null && errors.Count > 0) {
                        reportStatus = -1;
                        reportSourceSite = group.Source.GetFullUrl();
                        reportDestinationSite = group.Destination.GetFullUrl();
                        reportSourceUrl = sourceFormUrl;
                        reportDestinationUrl = destinationFormUrl;
                        reportSourceItem = "";
                        reportDestinationItem = "";
                        SetNotApplicableDefaults();
                        reportMessage = Strings.WebPartsMigrationFailed();
                        reportDetails = JoinLines(errors);
                        AddReportEntry();
                    }
                    LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.FormWebPartsMigrated());

                    try {
                        if (ViewUpdater != null && ViewUpdater.IsConnected) {
                            string viewPath = GetViewPath(group.Source.GetRequest().GetUrl());
                            if (!string.IsNullOrEmpty(viewPath)) {
                                try {
                                    ViewUpdater.UpdateViews(viewPath, destinationFormUrl);
                                    LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.FormViewsUpdated());
                                }
                                catch (Exception ex) {
                                    LogProcess(Strings.WarningCategory(), Strings.FormViewUpdateSource(), ex.Message);
                                }
                            }
                        }
                    }
                    catch (Exception ex) {
                        LogProcess(Strings.WarningCategory(), Strings.FormViewsSource(), ex.Message);
                    }
                }
            }
            LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.FormWebPartsCompleted());
        }

        /// <summary>
        /// Migrates web parts on the site's landing page. The page pair is picked in the order
        /// below. If none matches, sourcePage stays null, errors stays empty, and no report entry
        /// is made. The view update further down still runs in that case.
        /// </summary>
        private void MigrateLandingPageWebParts(global::ExportRequest source, global::ExportRequest destination) {
            try {
                LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.LandingPageStarted());
                List<WebPartRecord> webParts = new List<WebPartRecord>();
                try {
                    currentOperation = Strings.MigratingLandingPage();
                    reportSourceUrl = source.GetUrl() + Strings.DefaultPagePath();
                    reportDestinationUrl = destination.GetUrl() + Strings.DefaultPagePath();
                    UpdateStatus();
                }
                catch (Exception ex) {
                    LogProcess(Strings.WarningCategory(), Strings.LandingPageStatusSource(), ex.Message);
                }

                List<string> warnings = new List<string>();
                List<string> errors = new List<string>();
                string sourcePage = null;
                string destinationPage = null;
                // The pair is chosen by checking default page on both sides, then home page on
                // both sides, then source default to destination home. For example, a source with
                // only the default page and a destination with only the home page match the third
                // case. A source with only a home page and a destination with only a default page
                // match none.
                if (destination.PageExists(Strings.DefaultPagePath()) && source.PageExists(Strings.DefaultPagePath())) {
                    sourcePage = source.GetUrl() + Strings.DefaultPagePath();
                    destinationPage = destination.GetUrl() + Strings.DefaultPagePath();
                }
                else if (destination.PageExists(Strings.HomePagePath()) && source.PageExists(Strings.HomePagePath())) {
                    sourcePage = source.GetUrl() + Strings.HomePagePath();
                    destinationPage = destination.GetUrl() + Strings.HomePagePath();
                }
                else if (destination.PageExists(Strings.HomePagePath()) && source.PageExists(Strings.DefaultPagePath())) {
                    sourcePage = source.GetUrl() + Strings.DefaultPagePath();
                    destinationPage = destination.GetUrl() + Strings.HomePagePath();
                }
                if (sourcePage != null) {
                    // The web-part action is passed as an int. Warnings come back by ref and may
                    // replace the empty list created above.
                    errors = destination.MigrateLandingPageWebParts(source, destination, sourcePage, destinationPage, (int)ExportConfig.Webparts.webPartAction, ref webParts, ref warnings);
                    reportSourceUrl = sourcePage;
                    reportDestinationUrl = destinationPage;
                }

                // As in the other passes, errors give a status -1 entry, and warnings give a
                // status 1 entry only when there are no errors.
                if (errors != null && errors.Count > 0) {
                    reportStatus = -1;
                    reportSourceSite = source.GetUrl();
                    reportDestinationSite = destination.GetUrl();
                    reportSourceItem = "";
                    reportDestinationItem = "";
                    SetNotApplicableDefaults();
                    reportMessage = Strings.WebPartsMigrationFailed();
                    reportDetails = JoinLines(errors);
                    AddReportEntry();
                }
                else if (warnings != null && warnings.Count > 0) {
                    SetWarningResult(JoinLines(warnings));
                    reportSourceSite = source.GetUrl();
                    reportDestinationSite = destination.GetUrl();
                    reportSourceItem = "";
                    reportDestinationItem = "";
                    SetNotApplicableDefaults();
                    AddReportEntry();
                }

                try {
                    if (ViewUpdater != null && ViewUpdater.IsConnected) {
                        string viewPath = GetViewPath(source.GetUrl());
                        if (!string.IsNullOrEmpty(viewPath)) {
                            try {
                                ViewUpdater.UpdateViews(viewPath, destination.GetUrl() + Strings.DefaultPagePath());
                                LogProcess(Strings.InfoCategory(), Strings.LandingPageViewSource(), Strings.LandingPageViewsUpdated());
                            }
                            catch (Exception ex) {
                                LogProcess(Strings.WarningCategory(), Strings.LandingPageViewUpdateSource(), ex.Message);
                            }
                        }
                    }
                }
                catch (Exception ex) {
                    LogProcess(Strings.WarningCategory(), Strings.LandingPageViewsSource(), ex.Message);
                }
            }
            catch (Exception ex) {
                LogProcess(Strings.ErrorCategory(), Strings.LandingPageSource(), ex.Message);
            }
            LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.LandingPageCompleted());
        }

        /// <summary>
        /// Migrates web parts on each page file recorded in pageGroups. Each record's work is
        /// wrapped in its own try, so one failing page is logged as an error and the loop
        /// continues. Within a record, the steps after web-part migration (view update, check-in,
        /// metadata sync) each have their own try. A failure in one of them does not stop the next.
        /// </summary>
        private void MigratePublishingPageWebParts() {
            LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.PageWebPartsStarted());
            foreach (MigrationGroup group in pageGroups) {
                foreach (MigrationRecord record in group.Records) {
                    try {
                        DocumentFile sourceFile = group.Source.GetFile(record.SourceFileName, record.SourceFolder + Strings.Slash() + record.SourceFileName);
                        DocumentFile destinationFile = group.Destination.GetFile(record.DestinationFileName, record.DestinationFolder + Strings.Slash() + record.DestinationFileName);
                        // These shared fields are overwritten for every record, so they hold the
                        // current record's values throughout its iteration.
                        FieldMappingSource = group.Source;
                        SiteSettings = group.Destination;
                        approvalStatus = record.ApprovalStatus;
                        approvalAuthor = record.ApprovalAuthor;
                        itemStatus = record.Status;
                        defaultWebTitle = record.WebTitle;
                        defaultListTitle = record.ListTitle;
                        itemCreated = record.Created;
                        itemCreatedBy = record.CreatedBy;
                        itemModified = record.Modified;
                        itemModifiedBy = record.ModifiedBy;
                        itemVersion = record.Version;

                        // Web parts are migrated only for an existing source file that has web
                        // parts. The view update, check-in and metadata steps below run either
                        // way.
                        if (sourceFile != null && sourceFile.HasWebParts()) {
                            bool isPublishingPage = sourceFile.IsPublishingPage();
                            string pageLayout = string.Empty;
                            // The page layout is read only when the destination server version
                            // value is above 1, the page is a publishing page, and the layout
                            // property is present and non-null. Otherwise it stays empty. It is
                            // passed by ref, so MigrateWebParts can change it before it is written
                            // below.
                            if ((int)group.Destination.GetRequest().RequestManager.GetServerVersion() > 1
                                && isPublishingPage
                                && sourceFile.GetProperties().ContainsKey(Strings.PageLayoutFieldName())
                                && sourceFile.GetProperties()[Strings.PageLayoutFieldName()] != null) {
                                pageLayout = sourceFile.GetProperties()[Strings.PageLayoutFieldName()].ToString();
                            }

                            List<WebPartRecord> webParts = new List<WebPartRecord>();
                            List<string> warnings = new List<string>();
                            currentOperation = Strings.MigratingPageWebParts();
                            UpdateStatus();
                            List<string> errors = destinationFile.MigrateWebParts(sourceFile, ref webParts, ref pageLayout, (int)ExportConfig.Webparts.webPartAction, ref warnings);

                            // Writes the page layout to the destination item through the client
                            // object model. The list is loaded and executed first so its
                            // versioning flags can be read. The flags are switched off around the
                            // write and restored to the values read. When both flags were already
                            // off, the list is not updated at all.
                            if ((int)group.Destination.GetRequest().RequestManager.GetServerVersion() > 1 && isPublishingPage) {
                                using (SP.ClientContext context = ClientContextFactory2.CreateContext(group.Destination.GetRequest().GetUrl())) {
                                    context.Load(context.Web);
                                    SP.List list = context.Web.Lists.GetById(group.Destination.GetListId());
                                    context.Load(list);
                                    context.ExecuteQuery();
                                    bool versioningEnabled = list.EnableVersioning;
                                    bool minorVersionsEnabled = list.EnableMinorVersions;
                                    if (versioningEnabled || minorVersionsEnabled) {
                                        list.EnableVersioning = false;
                                        list.EnableMinorVersions = false;
                                        list.Update();
                                        context.ExecuteQuery();
                                    }
                                    SP.File file = context.Web.GetFileByServerRelativeUrl(destinationFile.GetUrl());
                                    context.Load(file);
                                    context.Load(file.ListItemAllFields);
                                    context.ExecuteQuery();
                                    SP.ListItem item = file.ListItemAllFields;
                                    item[Strings.PageLayoutFieldName()] = pageLayout;
                                    item.Update();
                                    context.ExecuteQuery();
                                    if (versioningEnabled || minorVersionsEnabled) {
                                        list.EnableVersioning = versioningEnabled;
                                        list.EnableMinorVersions = minorVersionsEnabled;
                                        list.Update();
                                        context.ExecuteQuery();
                                    }
                                }
                            }

                            // Errors take precedence. A status 1 warning entry is made only when
                            // there are no errors and at least one warning.
                            if (errors != null && errors.Count > 0) {
                                reportStatus = -1;
                                reportSourceUrl = sourceFile.GetFullUrl();
                                reportDestinationUrl = destinationFile.GetFullUrl();
                                reportSourceSite = sourceFile.GetRequest().GetUrl();
                                reportDestinationSite = destinationFile.GetRequest().GetUrl();
                                reportSourceItem = record.SourceFileName;
                                reportDestinationItem = record.DestinationFileName;
                                SetNotApplicableDefaults();
                                reportMessage = Strings.WebPartsMigrationFailed();
                                reportDetails = JoinLines(errors);
                                AddReportEntry();
                            }
                            else if (warnings != null && warnings.Count > 0) {
                                SetWarningResult(JoinLines(warnings));
                                string layoutMessage = string.Empty;
                                // When the layout does not match, its message is added to the
                                // details. SetWarningResult always leaves reportDetails non-null,
                                // so Trim is safe. Empty details get the prefix form. Otherwise
                                // the separator form is appended, for example "d" becomes "d" +
                                // separator + message + suffix.
                                if (!destinationFile.TryMatchPageLayout(sourceFile, ref layoutMessage)) {
                                    reportDetails = string.IsNullOrEmpty(reportDetails.Trim())
                                        ? Strings.PageLayoutMessagePrefix() + layoutMessage + Strings.PageLayoutMessageSuffix()
                                        : reportDetails + Strings.PageLayoutMessageSeparator() + layoutMessage + Strings.PageLayoutMessageSuffix();
                                }
                                reportSourceUrl = sourceFile.GetFullUrl();
                                reportDestinationUrl = destinationFile.GetFullUrl();
                                reportSourceSite = sourceFile.GetRequest().GetUrl();
                                reportDestinationSite = destinationFile.GetRequest().GetUrl();
                                reportSourceItem = record.SourceFileName;
                                reportDestinationItem = record.DestinationFileName;
                                SetNotApplicableDefaults();
                                AddReportEntry();
                            }
                        }

                        try {
                            // Views are updated only for files whose type equals the aspx
                            // extension, compared case-insensitively.
                            if (sourceFile.GetFileType().Equals(Strings.AspxExtension(), StringComparison.InvariantCultureIgnoreCase) && ViewUpdater != null && ViewUpdater.IsConnected) {
                                string viewPath = GetViewPath(group.Source.GetRequest().GetUrl());
                                if (!string.IsNullOrEmpty(viewPath)) {
                                    try {
                                        ViewUpdater.UpdateViews(viewPath, destinationFile.GetFullUrl());
                                    }
                                    catch (Exception ex) {
                                        LogProcess(Strings.WarningCategory(), Strings.PageViewUpdateSource(), ex.Message);
                                    }
                                }
                            }
                        }
                        catch (Exception ex) {
                            LogProcess(Strings.DebugCategory(), Strings.PageViewSource(), ex.Message);
                        }

                        try {
                            // The status is reset first, then the file is checked in with
                            // CheckInType 2 only if it is still checked out.
                            destinationFile.ResetStatus();
                            if (destinationFile.IsCheckedOut()) {
                                destinationFile.CheckIn("", (CheckInType)2);
                            }
                        }
                        catch (Exception ex) {
                            LogProcess(Strings.WarningCategory(), Strings.CheckInSource(), ex.Message);
                        }

                        try {
                            // Metadata is synced only for destination files that report metadata.
                            // A failure is logged as a warning and does not affect the report
                            // entries made above.
                            if (destinationFile.HasMetadata()) {
                                SyncFileMetadata(destinationFile);
                            }
                        }
                        catch (Exception ex) {
                            LogProcess(Strings.WarningCategory(), Strings.MetadataSource(), ex.Message);
                        }
                    }
                    catch (Exception ex) {
                        LogProcess(Strings.ErrorCategory(), Strings.PageWebPartsSource(), ex.Message);
                    }
                }
            }
            LogProcess(Strings.InfoCategory(), Strings.ProcessSitesSource(), Strings.PageWebPartsCompleted());
        }

        /// <summary>
        /// Fills the shared report fields for a feature result and adds one entry. The source URL
        /// goes into both the source URL and source site, and the feature id goes into the
        /// destination item. Callers pass an empty id for failures not tied to one feature.
        /// </summary>
        private void ReportFeatureResult(global::ExportRequest source, global::ExportRequest destination, string featureId, int status, string message, string details) {
            reportSourceUrl = source.GetUrl();
            reportSourceSite = source.GetUrl();
            reportDestinationItem = featureId;
            reportSourceItem = "";
            reportDestinationSite = destination.GetUrl();
            reportDestinationUrl = destination.GetUrl();
            reportStatus = status;
            reportMessage = message;
            reportDetails = details;
            AddReportEntry();
        }

        /// <summary>
        /// Sets status 1 and splits warning text into message or details. Text starting with the
        /// warning prefix (case-insensitive check) goes to details with every occurrence of the
        /// prefix removed, and the message is cleared. Any other text becomes the message, and
        /// details are cleared.
        /// </summary>
        private void SetWarningResult(string warningText) {
            reportStatus = 1;
            if (warningText.StartsWith(Strings.WarningPrefix(), StringComparison.InvariantCultureIgnoreCase)) {
                reportDetails = warningText.Replace(Strings.WarningPrefix(), "");
                reportMessage = "";
            }
            else {
                reportMessage = warningText;
                reportDetails = "";
            }
        }

        /// <summary>
        /// Fills the check-in, approval and publish states with the not-applicable text for entries
        /// that are not tied to an item state.
        /// </summary>
        private void SetNotApplicableDefaults() {
            defaultCheckInState = Strings.NotApplicable();
            defaultApprovalState = Strings.NotApplicable();
            defaultPublishState = Strings.NotApplicable();
        }

        /// <summary>
        /// Appends each line followed by a newline, including the last, so ["a", "b"] gives "a",
        /// newline, "b", newline. An empty sequence gives an empty string.
        /// </summary>
        private static string JoinLines(IEnumerable<string> lines) {
            StringBuilder builder = new StringBuilder();
            foreach (string line in lines) {
                builder.Append(line);
                builder.AppendLine();
            }
            return builder.ToString();
        }

        /// <summary>
        /// Returns the unescaped path part of an absolute URL. For example, a site URL ending in
        /// "/sites/a%20b" gives "/sites/a b". A path that is empty after trimming becomes a slash.
        /// new Uri throws on relative or malformed input, and every caller wraps the call in a try.
        /// </summary>
        private static string GetViewPath(string url) {
            string path = new Uri(url).LocalPath;
            if (string.IsNullOrEmpty(path.Trim())) {
                path = Strings.Slash();
            }
            return path;
        }

        /// <summary>
        /// Calls that pass a single string as the third argument bind to this overload, because it
        /// is a better match than the params one.
        /// </summary>
        private static void LogProcess(string category, string source, string message) {
            Logging.ExportLogger.GetInstance().WriteToLog(category, source, message);
        }

        /// <summary>
        /// Used where a message is built from several parts passed as an object array.
        /// </summary>
        private static void LogProcess(string category, string source, params object[] values) {
            Logging.ExportLogger.GetInstance().WriteToLog(category, source, values);
        }
    }
}
