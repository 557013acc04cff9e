/*
 * Builds destination SharePoint lists from source lists during a migration, and turns
 * string-valued task options into the typed settings the runner reads. CreateList resolves the
 * target list template: it maps the source template name, checks that it exists on the
 * destination, and picks a document template for template 101. It then copies list settings into a
 * ListCreationDetails, creates the list by one of two routes depending on the destination version
 * family, and records the outcome in the shared _action* fields. The Get*Options methods write
 * into _taskSettings. GetExistingOptions reads what the web part, workflow, alert, view and
 * permission options already hold, so it belongs after they are set. ClearProcessedItemsCount
 * zeroes the per-category counters that methods such as CreateList increment.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml.XPath;
using OpenXmlPackaging = DocumentFormat.OpenXml.Packaging.OpenXmlPackage;
using OpenXmlWordProcessing = DocumentFormat.OpenXml.Packaging.WordprocessingDocument;
using OpenXmlSpreadSheet = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument;
using OpenXmlText = DocumentFormat.OpenXml.Wordprocessing.Text;
using OpenXmlTable = DocumentFormat.OpenXml.Wordprocessing.Table;
using System.Security.Principal;
using Pelvera.SharePoint.Remoting;
using DocumentFormat.OpenXml.Packaging;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using WorkflowServices = Microsoft.SharePoint.Client.WorkflowServices;


namespace Pelvera.XPlica.Exporting.ProcessManagement 
{
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {
        /// <summary>
        /// Creates the destination counterpart of sourceList in destinationWeb and returns it. It
        /// returns null when no usable target template exists or when creation produced no list.
        /// Besides the return value, it reports through the shared _action* fields,
        /// _entryListErrors, _destinationPath and _isListCreatedByXPlica.
        /// </summary>
        private SPList CreateList(SPWeb destinationWeb, SPList sourceList)
        {
            // Stays null on the missing-template path and when creation returns nothing, so the
            // final return yields null unless a creation route returned a list.
            SPList destinationList = null;

            try
            {
                // The label is built before any other work, so the UI shows which list is being
                // migrated while the later steps run.
                _actionName = Resources.XPlicaStrings.ActionMigratingSPList + sourceList.Title + Resources.XPlicaStrings.ActionParameterEnd;


                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                // Collects every setting the creation routes need. TemplateID starts as the source
                // BaseTemplate and is replaced only if template mapping finds a destination match.
                XPlicaListManagement12.ListCreationDetails listCreationDetail = new XPlicaListManagement12.ListCreationDetails();

                listCreationDetail.Description = sourceList.Description;
                listCreationDetail.TemplateID = sourceList.BaseTemplate;

                string templateName = string.Empty;
                string targetTemplateName = string.Empty;

                // Deferred LINQ query that runs when Any() and First() enumerate it, matching the
                // source list's numeric BaseTemplate against the source web's known templates.
                IEnumerable<tpListTemplateType> listTemp = from tpListTemplateType template in _sourceListTemplates
                                                           where template.Type == sourceList.BaseTemplate
                                                           select template;

                if (listTemp.Any())
                {
                    // If several templates share the type, only the first one's internal name is
                    // used. When MapListTemplate returns null or empty, no mapping applies and the
                    // source template ID is kept.
                    templateName = listTemp.First().InternalName;
                    targetTemplateName = MapListTemplate(templateName);
                    if (!string.IsNullOrEmpty(targetTemplateName))
                    {
                        // Target templates are matched by internal name ignoring case, so a mapped
                        // name that differs only in casing from the destination's entry still
                        // matches.
                        IEnumerable<tpListTemplateType> listTargetTemplate = from tpListTemplateType template in _targetListTemplates
                                                                             where string.Equals(template.InternalName, targetTemplateName, StringComparison.InvariantCultureIgnoreCase)
                                                                             select template;
                        if (listTargetTemplate.Any())
                        {
                            // The mapped template supplies both the numeric type and the feature
                            // ID. For example, a source BaseTemplate of 5 whose mapped destination
                            // entry has Type 9 makes TemplateID 9.
                            listCreationDetail.TemplateID = listTargetTemplate.First().Type;
                            listCreationDetail.TemplateFeatureID = listTargetTemplate.First().FeatureID;
                        }
                    }
                }

                // Also deferred: it reads listCreationDetail.TemplateID when enumerated below, not
                // when declared, and TemplateID is not changed in between.
                IEnumerable<tpListTemplateType> listTarTemp = from tpListTemplateType template in _targetListTemplates
                                                              where template.Type == listCreationDetail.TemplateID
                                                              select template;

                // Only an unmapped template is checked for existence on the destination. When a
                // mapped name was produced, the ID and feature ID set above, if any, are used as
                // they stand.
                if (string.IsNullOrEmpty(targetTemplateName))
                {
                    // No destination template has the source's type, so the list cannot be
                    // created. The failure is recorded with result -1 and status index -2, counted
                    // in _entryListErrors and written out by TrackImportProcess before null is
                    // returned.
                    if (!listTarTemp.Any())
                    {
                        _actionRemarks = Resources.XPlicaStrings.TemplateMissing + templateName + Resources.XPlicaStrings.TemplateMissing2;
                        _actionResult = -1;
                        _actionStatus = Resources.XPlicaStrings.Failed;
                        _actionSorceItemID = sourceList.ID.ToString();
                        _actionDestinationBaseURL = destinationWeb.ServerRelativeUrl;
                        _actionSourceBaseURL = sourceList.ParentWeb.ServerRelativeUrl;
                        _actionStatusIndex = -2;

                        _entryListErrors++;

                        TrackImportProcess();

                        // The finally block still runs on this return and clears _newName.
                        return null;
                    }

                    // The feature ID comes from the first destination template of the same type.
                    listCreationDetail.TemplateFeatureID = listTarTemp.First().FeatureID;
                }

                // Cleared for every template. Only template 101 sets a value below, so other
                // templates pass an empty document template to the creation routes.
                listCreationDetail.DocumentTemplateID = string.Empty;

                if (listCreationDetail.TemplateID == 101)
                {
                    if (!string.IsNullOrEmpty(sourceList.DocumentTemplateUrl))
                    {
                        // Takes the file name after the last '/' and lower-cases it before
                        // mapping, so "/sites/a/Lib/Forms/Sample.DOTX" gives "sample.dotx". A URL
                        // with no '/' gives LastIndexOf -1, so the whole URL is used.
                        string conyTemplateName = sourceList.DocumentTemplateUrl.Substring(sourceList.DocumentTemplateUrl.LastIndexOf("/") + 1).ToLower();

                        conyTemplateName = MapListDocumentTemplate(conyTemplateName);

                        // The case labels are resource constants compared with ordinal,
                        // case-sensitive string equality, which is why the name is lower-cased
                        // first. Each recognised name is swapped for its paired document resource.
                        switch (conyTemplateName)
                        {
                            case Resources.XPlicaStrings.DocumentPlainDotx:
                                {
                                    listCreationDetail.DocumentTemplateID = Resources.XPlicaStrings.DocumentPlainDocx;
                                    break;
                                }
                            case Resources.XPlicaStrings.DocumentPlainDotm:
                                {
                                    listCreationDetail.DocumentTemplateID = Resources.XPlicaStrings.DocumentPlainDocm;
                                    break;
                                }
                            case Resources.XPlicaStrings.DocumentSurveyDotx:
                                {
                                    listCreationDetail.DocumentTemplateID = Resources.XPlicaStrings.DocumentSurveyDocx;
                                    break;
                                }
                            case Resources.XPlicaStrings.DocumentSurveyDotm:
                                {
                                    listCreationDetail.DocumentTemplateID = Resources.XPlicaStrings.DocumentSurveyDocm;
                                    break;
                                }
                            case Resources.XPlicaStrings.DocumentMeetingDotx:
                                {
                                    listCreationDetail.DocumentTemplateID = Resources.XPlicaStrings.DocumentMeetingDocx;
                                    break;
                                }
                            case Resources.XPlicaStrings.DocumentMeetingDotm:
                                {
                                    listCreationDetail.DocumentTemplateID = Resources.XPlicaStrings.DocumentMeetingDocm;
                                    break;
                                }
                            case Resources.XPlicaStrings.DocumentMtgWorkspaceDotx:
                                {
                                    listCreationDetail.DocumentTemplateID = Resources.XPlicaStrings.DocumentMtgWorkspaceDocx;
                                    break;
                                }
                            case Resources.XPlicaStrings.DocumentMtgworkspaceDotm:
                                {
                                    listCreationDetail.DocumentTemplateID = Resources.XPlicaStrings.DocumentMtgworkspaceDocm;
                                    break;
                                }
                            case Resources.XPlicaStrings.DocumentWebPageDotx:
                                {
                                    listCreationDetail.DocumentTemplateID = Resources.XPlicaStrings.DocumentWebPageDocx;
                                    break;
                                }
                            case Resources.XPlicaStrings.DocumentBasicPageDotx:
                                {
                                    listCreationDetail.DocumentTemplateID = Resources.XPlicaStrings.DocumentBasicPageDocx;
                                    break;
                                }
                            default:
                                {
                                    // An unrecognised name passes the full original URL, not the
                                    // lower-cased file name.
                                    listCreationDetail.DocumentTemplateID = sourceList.DocumentTemplateUrl;
                                    break;
                                }
                        }
                    }
                    else
                    {
                        // A template 101 list with no document template URL gets the plain
                        // document resource.
                        listCreationDetail.DocumentTemplateID = Resources.XPlicaStrings.DocumentPlainDocx;
                    }
                }

                // The same two settings are copied again onto the created list after creation,
                // below.
                if (listCreationDetail.TemplateID == 102)
                {
                    listCreationDetail.ShowUser = sourceList.ShowUser;
                    listCreationDetail.AllowMultiResponses = sourceList.AllowMultiResponses;
                }

                if (listCreationDetail.TemplateID == 106)
                {
                    listCreationDetail.EnablePeopleSelector = true;
                }

                if (listCreationDetail.TemplateID == 600)
                {
                    listCreationDetail.ExternalDataSourceName = sourceList.ExternalDataSourceName;
                }

                listCreationDetail.QuickLaunch = sourceList.ShowQuickLaunchLink;

                // Versioning, approval, folder and content type settings are copied only for
                // templates other than 102, and only when _destinationWeb is in the SP2010 family.
                // Otherwise these fields keep their defaults.
                if (listCreationDetail.TemplateID != 102)
                {
                    if (_destinationWeb.SharePointVersion.VersionFamily == SPVersionFamily.SP2010)
                    {
                        listCreationDetail.EnableVersioning = sourceList.EnableVersioning;
                        listCreationDetail.DraftVersionVisibility = (int)sourceList.DraftVersionVisibility;
                        listCreationDetail.MajorVersionLimit = sourceList.MajorVersionLimit;
                        listCreationDetail.DraftMajorVersionsLimit = sourceList.DraftMajorVersionsLimit;
                        listCreationDetail.EnableMinorVersion = sourceList.EnableMinorVersion;
                        listCreationDetail.ForceCheckout = sourceList.ForceCheckout;
                        listCreationDetail.RequireModeration = sourceList.RequireModeration;
                        listCreationDetail.EnableFolderCreation = sourceList.EnableFolderCreation;
                        // For a source newer than SP2010, the source flag is kept as is. For an
                        // SP2010 or older source with BaseTypeID 1, folder creation is turned on
                        // regardless of the source.
                        if (sourceList.ParentWeb.SharePointVersion.VersionFamily > SPVersionFamily.SP2010)
                        {
                            listCreationDetail.EnableFolderCreation = sourceList.EnableFolderCreation;
                        }
                        else
                        {
                            if (sourceList.BaseTypeID == 1)
                            {
                                listCreationDetail.EnableFolderCreation = true;
                            }
                        }

                        // Mirrors the source's content type setting; the template list below can
                        // still force it on.
                        if (sourceList.ContentTypesEnabled)
                        {
                            listCreationDetail.EnableContentTypes = true;
                        }

                        else
                        {
                            listCreationDetail.EnableContentTypes = false;
                        }

                        // For any of these template IDs, content types are enabled even if the
                        // source had them off.
                        if (listCreationDetail.TemplateID == 130
                            || listCreationDetail.TemplateID == 108
                            || listCreationDetail.TemplateID == 851
                            || listCreationDetail.TemplateID == 480
                            || listCreationDetail.TemplateID == 433
                            || listCreationDetail.TemplateID == 106
                            || listCreationDetail.TemplateID == 107
                            || listCreationDetail.TemplateID == 150
                            || listCreationDetail.TemplateID == 432
                            || listCreationDetail.TemplateID == 404
                            || listCreationDetail.TemplateID == 403
                            || listCreationDetail.TemplateID == 405
                            || listCreationDetail.TemplateID == 402)
                        {
                            listCreationDetail.EnableContentTypes = true;
                        }
                    }
                }

                listCreationDetail.ExcludeFromOfflineClient = sourceList.ExcludeFromOfflineClient;

                string destinationPath = string.Empty;
                string folderCreationLog = string.Empty;

                // Newer destinations create the list through the destination web from the source
                // list, passing only the template ID, document template and feature ID. The log
                // and the path come back by ref.
                if (destinationWeb.SharePointVersion.VersionFamily > SPVersionFamily.SP2010)
                {
                    destinationList = destinationWeb.CreateList(sourceList, listCreationDetail.TemplateID,
                    listCreationDetail.DocumentTemplateID, listCreationDetail.TemplateFeatureID, ref folderCreationLog, ref destinationPath);
                }
                else
                {
                    // Older destinations get the full ListCreationDetails. The call returns the
                    // path used next and fills folderCreationLog.
                    destinationPath = _x64updater.CreateList(sourceList.Title, listCreationDetail, out folderCreationLog);
                    string exclude = string.Empty;
                    // The list is then fetched at that path and picked out by the source list's
                    // title.
                    destinationList = _destinationRequestManager.GetList(destinationPath, ref exclude, null).GetListByName(sourceList.Title);
                }

                if (destinationList != null)
                {
                    // These are set only when a list object came back, so later steps know the
                    // destination path and that the list was created in this run.
                    _destinationPath = destinationPath;
                    _isListCreatedByXPlica = true;

                    // Checks the source BaseTemplate, not the possibly mapped TemplateID. The
                    // values are re-applied on the list object because listCreationDetail is
                    // passed only to the older-destination route.
                    if (sourceList.BaseTemplate == 102)
                    {
                        destinationList.AllowMultiResponses = sourceList.AllowMultiResponses;
                        destinationList.ShowUser = sourceList.ShowUser;
                    }

                    if (destinationList != null && sourceList.BaseTemplate == 108 && sourceList.EnableModeration)
                    {
                        // For source template 108 with moderation enabled, the destination gets
                        // the source's RequireModeration value.
                        destinationList.SetEnableModeration(sourceList.RequireModeration);
                    }

                    // Success record: status index 2 and result 0, the counterparts of -2 and -1
                    // on the missing-template path. Source and destination URLs, names and the
                    // source ID are all filled.
                    _actionStatusIndex = 2;
                    _actionRemarks = "";
                    _actionResult = 0;
                    _actionSource = sourceList.ServerRelativeUrl;
                    _actionSourceBaseURL = sourceList.ParentWeb.ServerRelativeUrl;
                    _actionSourceItemName = sourceList.Title;
                    _actionDestination = destinationList.ServerRelativeUrl;
                    _actionDestinationBaseURL = destinationList.ParentWeb.ServerRelativeUrl;
                    _actionDestinationItemName = sourceList.Title;
                    _actionSorceItemID = sourceList.ID.ToString();
                    _actionStatus = Resources.XPlicaStrings.Completed;
                }
                else
                {
                    // When no list came back, only the remarks change, carrying whatever log the
                    // creation route returned. The other _action* fields and the list error
                    // counter keep their previous values.
                    _actionRemarks = folderCreationLog;
                }

            }
            catch (Exception)
            {
            }
            finally
            {
                // Runs on every exit, including the early null return, so _newName does not carry
                // over into the next list.
                _newName = string.Empty;
            }
            return destinationList;
        }

        /// <summary>
        /// Turns stored option names into enum values in _taskSettings.Webparts. Enum.Parse here is
        /// case-sensitive and throws ArgumentException for a name that is not a member.
        /// </summary>
        void GetWebPartOptions(string webPartHandler, string landingPage, string formPage, string listViewPage, string pageWebParts, string existingWebParts)
        {
            // The master handler gates the rest. With it set, each empty sub-option falls back to
            // DoNotMigrate, or to Retain for existing web parts.
            if (!string.IsNullOrEmpty(webPartHandler))
            {
                _taskSettings.Webparts.option = (Model.WebParts.WebpartOptions)Enum.Parse(typeof(Model.WebParts.WebpartOptions), webPartHandler);

                if (!string.IsNullOrEmpty(landingPage))
                    _taskSettings.Webparts.landingPage = (Model.WebParts.WebpartOptions)Enum.Parse(typeof(Model.WebParts.WebpartOptions), landingPage);
                else
                    _taskSettings.Webparts.landingPage = Model.WebParts.WebpartOptions.DoNotMigrate;

                if (!string.IsNullOrEmpty(formPage))
                    _taskSettings.Webparts.formWebparts = (Model.WebParts.WebpartOptions)Enum.Parse(typeof(Model.WebParts.WebpartOptions), formPage);
                else
                    _taskSettings.Webparts.formWebparts = Model.WebParts.WebpartOptions.DoNotMigrate;

                if (!string.IsNullOrEmpty(listViewPage))
                    _taskSettings.Webparts.listViewWebparts = (Model.WebParts.WebpartOptions)Enum.Parse(typeof(Model.WebParts.WebpartOptions), listViewPage);
                else
                    _taskSettings.Webparts.listViewWebparts = Model.WebParts.WebpartOptions.DoNotMigrate;



                if (!string.IsNullOrEmpty(pageWebParts))
                    _taskSettings.Webparts.pageWebparts = (Model.WebParts.WebpartOptions)Enum.Parse(typeof(Model.WebParts.WebpartOptions), pageWebParts);
                else
                    _taskSettings.Webparts.pageWebparts = Model.WebParts.WebpartOptions.DoNotMigrate;

                // ExistingWebpartSettings is a different enum from the other five web part
                // settings.
                if (!string.IsNullOrEmpty(existingWebParts))
                    _taskSettings.Webparts.webPartAction = (Model.WebParts.ExistingWebpartSettings)Enum.Parse(typeof(Model.WebParts.ExistingWebpartSettings), existingWebParts);
                else
                    _taskSettings.Webparts.webPartAction = Model.WebParts.ExistingWebpartSettings.Retain;
            }
            else
            {
                // With the master handler empty, all five web part settings are switched off and
                // existing web parts are kept, whatever the other arguments hold.
                _taskSettings.Webparts.option = Model.WebParts.WebpartOptions.DoNotMigrate;
                _taskSettings.Webparts.pageWebparts = Model.WebParts.WebpartOptions.DoNotMigrate;
                _taskSettings.Webparts.landingPage = Model.WebParts.WebpartOptions.DoNotMigrate;
                _taskSettings.Webparts.formWebparts = Model.WebParts.WebpartOptions.DoNotMigrate;
                _taskSettings.Webparts.listViewWebparts = Model.WebParts.WebpartOptions.DoNotMigrate;
                _taskSettings.Webparts.webPartAction = Model.WebParts.ExistingWebpartSettings.Retain;
            }
        }

        /// <summary>
        /// Each flag changes only when its string is present; null or empty leaves the current
        /// setting. Convert.ToBoolean accepts "True" or "False" in any casing and throws
        /// FormatException on other text.
        /// </summary>
        void GetFolderOptions(string rootFolderOption, string unavailableFolderOption)
        {
            if (!string.IsNullOrEmpty(rootFolderOption))
            {
                _taskSettings.FolderOptions.CreateRootFolder = Convert.ToBoolean(rootFolderOption);
            }

            if (!string.IsNullOrEmpty(unavailableFolderOption))
            {
                _taskSettings.FolderOptions.CreateUnavailableFolders = Convert.ToBoolean(unavailableFolderOption);
            }
        }

        /// <summary>
        /// Derives conflict handling from one shared string plus options already in _taskSettings,
        /// so it must run after those options are set. The == comparisons are ordinal and
        /// case-sensitive.
        /// </summary>
        void GetExistingOptions(string existingOptions)
        {
            // With web parts not migrated, the existing-web-part action is forced to Retain,
            // overriding what GetWebPartOptions set.
            if (_taskSettings.Webparts.option == Model.WebParts.WebpartOptions.DoNotMigrate)
            {
                _taskSettings.Webparts.webPartAction = Model.WebParts.ExistingWebpartSettings.Retain;
            }

            if(_taskSettings.SharePointContentOptions.WorkflowOption == Model.SPContentOptions.WorkflowSettings.Migrate)
            {

                // For workflows, Overwrite maps to Replace; Ignore and any other value, including
                // Update, map to Skip.
                if (existingOptions == Resources.XPlicaStrings.Ignore)
                {
                    _taskSettings.SharePointContentOptions.ExistingWorkflows = Model.SPContentOptions.WorkflowsConflict.Skip;
                }
                else if (existingOptions == Resources.XPlicaStrings.Overwrite)
                {
                    _taskSettings.SharePointContentOptions.ExistingWorkflows = Model.SPContentOptions.WorkflowsConflict.Replace;
                }
                else
                {
                    _taskSettings.SharePointContentOptions.ExistingWorkflows = Model.SPContentOptions.WorkflowsConflict.Skip;
                }
            }

            if (_taskSettings.SharePointContentOptions.AlertOption == Model.SPContentOptions.AlertOptions.Migrate)
            {
                // Unlike workflows, alerts have no fallback: a value matching none of the three
                // leaves ExistingAlerts unchanged.
                if (existingOptions == Resources.XPlicaStrings.Ignore)
                {
                    _taskSettings.SharePointContentOptions.ExistingAlerts = Model.SPContentOptions.AlertsConflict.Skip;
                }
                else if (existingOptions == Resources.XPlicaStrings.Update)
                {

                    _taskSettings.SharePointContentOptions.ExistingAlerts = Model.SPContentOptions.AlertsConflict.Merge;
                }
                else if (existingOptions == Resources.XPlicaStrings.Overwrite)
                {
                    _taskSettings.SharePointContentOptions.ExistingAlerts = Model.SPContentOptions.AlertsConflict.Replace;
                }
            }

            // Whenever views are exported, existing views are set to DontOverwrite;
            // existingOptions plays no part here.
            if (_taskSettings.Metadata.ExportSharePointViews != Model.ExportSharePointViewsOptions.DoNotExport)
            {
                _taskSettings.Metadata.viewOption = Model.MetadataSettings.ExistingViewSettingsOptions.DontOverwrite;
            }

            // Roles and users/groups always get the same choice; an unmatched value leaves both
            // unchanged.
            if (_taskSettings.PermissionSettings.option == Model.SPPermissionSettings.PermissionOption.Migrate)
            {
                if (existingOptions == Resources.XPlicaStrings.Ignore)
                {
                    _taskSettings.PermissionSettings.migrateRolesIfAvailable = Model.SPPermissionSettings.updateObjectsOption.Ignore;
                    _taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = Model.SPPermissionSettings.updateObjectsOption.Ignore;
                }
                else if (existingOptions == Resources.XPlicaStrings.Update)
                {
                    _taskSettings.PermissionSettings.migrateRolesIfAvailable = Model.SPPermissionSettings.updateObjectsOption.Update;
                    _taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = Model.SPPermissionSettings.updateObjectsOption.Update;
                }
                else if (existingOptions == Resources.XPlicaStrings.Overwrite)
                {
                    _taskSettings.PermissionSettings.migrateRolesIfAvailable = Model.SPPermissionSettings.updateObjectsOption.Overwrite;
                    _taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = Model.SPPermissionSettings.updateObjectsOption.Overwrite;
                }
            }
        }

        /// <summary>
        /// Zeroes the completed, ignored and error counts for files, items, folders, document sets,
        /// lists and webs, eighteen counters in all. Counts such as _entryListErrors keep
        /// accumulating across calls until this runs.
        /// </summary>
        void ClearProcessedItemsCount()
        {
            _entryFileCompleted = 0;
            _entryFileIgnored = 0;
            _entryFileErrors = 0;

            _entryItemCompleted = 0;
            _entryItemIgnored = 0;
            _entryItemErrors = 0;

            _entryFolderCompleted = 0;
            _entryFolderIgnored = 0;
            _entryFolderErrors = 0;

            _entryDocumentSetCompleted = 0;
            _entryDocumentSetIgnored = 0;
            _entryDocumentSetErrors = 0;

            _entryListCompleted = 0;
            _entryListIgnored = 0;
            _entryListErrors = 0;

            _entryWebCompleted = 0;
            _entryWebIgnored = 0;
            _entryWebErrors = 0;
        }

        /// <summary>
        /// Splits a "site/folder" option string and sets the site and folder flags from its parts.
        /// Null or empty input leaves every setting unchanged.
        /// </summary>
        void GetTraversalOptions(string traversalOptions)
        {
            string folderOption = string.Empty;
            string siteOption = string.Empty;

            if (!string.IsNullOrEmpty(traversalOptions))
            {
                // Splits at the last '/', so "Import Sub Sites/Import Top Level Only" gives
                // siteOption "Import Sub Sites" and folderOption "Import Top Level Only". Without
                // a '/', the whole text is the folder option and site settings are untouched.
                if (traversalOptions.Contains('/'))
                {
                    siteOption = traversalOptions.Substring(0, traversalOptions.LastIndexOf('/'));
                    folderOption = traversalOptions.Substring(traversalOptions.LastIndexOf('/') + 1);
                }
                else
                {
                    folderOption = traversalOptions;
                }

                // Both parts are trimmed, so spaces around the '/' do not matter; otherwise the
                // labels must match exactly, including case.
                switch (folderOption.Trim())
                {
                    case "Import With no folder structure":
                        {
                            _taskSettings.FolderOptions.ImportTopLevelOnly = false;
                            _taskSettings.FolderOptions.ImportWithFolderStructure = false;
                            _taskSettings.FolderOptions.ImportFolderStructureOnly = false;
                            _taskSettings.FolderOptions.DoNotImportAnyContent = false;
                            break;
                        }

                    case "Import Folder Structure Only":
                        {
                            _taskSettings.FolderOptions.ImportTopLevelOnly = false;
                            _taskSettings.FolderOptions.ImportWithFolderStructure = true;
                            _taskSettings.FolderOptions.ImportFolderStructureOnly = true;
                            _taskSettings.FolderOptions.DoNotImportAnyContent = false;
                            break;
                        }

                    case "Import Top Level Only":
                        {
                            _taskSettings.FolderOptions.ImportTopLevelOnly = true;
                            _taskSettings.FolderOptions.ImportWithFolderStructure = false;
                            _taskSettings.FolderOptions.ImportFolderStructureOnly = false;
                            _taskSettings.FolderOptions.DoNotImportAnyContent = false;
                            break;
                        }

                    // Any unrecognised or empty folder text, such as the part after a trailing
                    // '/', falls back to importing with folder structure.
                    default:
                        {
                            _taskSettings.FolderOptions.ImportTopLevelOnly = false;
                            _taskSettings.FolderOptions.ImportWithFolderStructure = true;
                            _taskSettings.FolderOptions.ImportFolderStructureOnly = false;
                            _taskSettings.FolderOptions.DoNotImportAnyContent = false;
                            break;
                        }
                }

                if (!string.IsNullOrEmpty(siteOption))
                {
                    // An unrecognised site option matches no case and leaves SiteOptions as they
                    // were.
                    switch (siteOption.Trim())
                    {
                        case ("Import Sub Sites"):
                            {
                                _taskSettings.SiteOptions.ImportAllSitesAndSites = true;
                                _taskSettings.SiteOptions.ImportTopLevelSiteOnly = false;
                                break;
                            }

                        case "Import Top Level Sites Only":
                            {
                                _taskSettings.SiteOptions.ImportAllSitesAndSites = false;
                                _taskSettings.SiteOptions.ImportTopLevelSiteOnly = true;
                                break;
                            }
                    }
                }
            }
        }

        /// <summary>
        /// ImportList is set true before the pattern is read, so a null or empty pattern leaves
        /// lists on and every other setting unchanged.
        /// </summary>
        void GetSiteTraversalOptions(string wildCard)
        {
            _taskSettings.SiteOptions.ImportList = true;
            if (!string.IsNullOrEmpty(wildCard))
            {
                // Each case sets the same seven flags in a fixed combination. The cases differ
                // only in top-level site versus all sites, and in whether folder structure and
                // lists are imported.
                switch (wildCard.Trim())
                {
                    case "*\\*\\...":
                        {
                            _taskSettings.SiteOptions.ImportAllSitesAndSites = false;
                            _taskSettings.SiteOptions.ImportTopLevelSiteOnly = true;
                            _taskSettings.FolderOptions.ImportTopLevelOnly = false;
                            _taskSettings.FolderOptions.ImportWithFolderStructure = true;
                            _taskSettings.FolderOptions.ImportFolderStructureOnly = false;
                            _taskSettings.FolderOptions.DoNotImportAnyContent = false;
                            _taskSettings.SiteOptions.ImportList = true;
                            break;
                        }
                    case "***\\*\\...\\*":
                        {
                            _taskSettings.SiteOptions.ImportAllSitesAndSites = true;
                            _taskSettings.SiteOptions.ImportTopLevelSiteOnly = false;
                            _taskSettings.FolderOptions.ImportTopLevelOnly = false;
                            _taskSettings.FolderOptions.ImportWithFolderStructure = false;
                            _taskSettings.FolderOptions.ImportFolderStructureOnly = false;
                            _taskSettings.FolderOptions.DoNotImportAnyContent = false;
                            _taskSettings.SiteOptions.ImportList = false;
                            break;
                        }
                    case "*\\*\\*\\...":
                        {
                            _taskSettings.SiteOptions.ImportAllSitesAndSites = false;
                            _taskSettings.SiteOptions.ImportTopLevelSiteOnly = true;
                            _taskSettings.FolderOptions.ImportTopLevelOnly = false;
                            _taskSettings.FolderOptions.ImportWithFolderStructure = false;
                            _taskSettings.FolderOptions.ImportFolderStructureOnly = false;
                            _taskSettings.FolderOptions.DoNotImportAnyContent = false;
                            _taskSettings.SiteOptions.ImportList = false;
                            break;
                        }
                    case "***\\*\\*\\...\\*":
                        {
                            _taskSettings.SiteOptions.ImportAllSitesAndSites = true;
                            _taskSettings.SiteOptions.ImportTopLevelSiteOnly = false;
                            _taskSettings.FolderOptions.ImportTopLevelOnly = false;
                            _taskSettings.FolderOptions.ImportWithFolderStructure = true;
                            _taskSettings.FolderOptions.ImportFolderStructureOnly = false;
                            _taskSettings.FolderOptions.DoNotImportAnyContent = false;
                            _taskSettings.SiteOptions.ImportList = true;
                            break;
                        }
                    // An unrecognised pattern gets all sites, folder structure and lists, the same
                    // combination as the fourth pattern.
                    default:
                        {
                            _taskSettings.SiteOptions.ImportAllSitesAndSites = true;
                            _taskSettings.SiteOptions.ImportTopLevelSiteOnly = false;
                            _taskSettings.FolderOptions.ImportTopLevelOnly = false;
                            _taskSettings.FolderOptions.ImportWithFolderStructure = true;
                            _taskSettings.FolderOptions.ImportFolderStructureOnly = false;
                            _taskSettings.FolderOptions.DoNotImportAnyContent = false;
                            _taskSettings.SiteOptions.ImportList = true;
                            break;
                        }
                }
            }
        }
    }
}
