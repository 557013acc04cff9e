/*
 * Checks SharePoint role bindings and group membership for mapped accounts, applies configured
 * role mappings to a target folder, and manages the CSV log files and progress counters of an
 * import run. CreateTaskActivityPersistance and the Start*Log methods open Unicode writers and
 * write header rows, the private Write*LogEntry methods append rows to them, and the Close*
 * methods flush and release them, so the open calls have to come first. WriteMainLogEntry is the
 * central step: it writes each entry, copies entries with a negative code or comments to the
 * failure and verify logs, updates the retry counter and overall result, and resets the shared
 * comments field. Shared fields such as comments, intResultCode, entryIndex, nodeId and the path
 * fields carry each entry's data between these methods.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.IO;
using System.Xml;
using Pelvera.Dockit.Importing.UserGroupManagement;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Controls;
using ResourceStrings = Resources.ResourceStrings;
using LogManager = Logging.LogManager;
using CsvFormatter = ListValueSplitter.CsvFormatter;
using SharePointItem = BdcFields.SharePointItem;
using ImportTimer = Evaluation.ImportTimer;

namespace DocumentImport
{
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {

        /// <summary>
        /// Checks whether the given role bindings grant more than Limited Access
        /// </summary>
        /// <param name="roleDefinationBindings">Role Defnation Bindings</param>
        /// <param name="accountName">Account Name</param>
        /// <returns>false if there are no roles or only Limited Access, true otherwise</returns>
        private bool HasRolesBeyondLimitedAccess(RoleDefinitionBindingCollection roleDefinationBindings, string accountName)
        {
            // The result depends on how many bindings there are. More than one binding counts as
            // access beyond Limited Access, whatever the roles are. No bindings counts as no
            // access. Exactly one binding is judged by its role Id in the loop.
            bool userPermission = true;
            if (roleDefinationBindings.Count > 1)
            {
                userPermission = true;
            }
            else if (roleDefinationBindings.Count == 0)
            {
                userPermission = false;
            }
            else
            {
                // With exactly one binding this loop runs once, so the result is false only when
                // that single role is the Limited Access definition; e.g. a lone Read binding
                // gives true.
                foreach (RoleDefinition rd in roleDefinationBindings)
                {
                    if (rd.Id == 1073741825)//Limited Access
                    {
                        userPermission = false;
                    }
                    else
                    {
                        userPermission = true;
                    }

                }
            }
            return userPermission;
        }

        /// <summary>
        /// Check whether Site Group with given user/Group name is available on SP_SITE
        /// </summary>
        /// <param name="accountName">Account Name</param>
        /// <returns>true if site group with given name found, false otherwise</returns>
        private bool IsUserInSiteGroup(string accountName)
        {

            // Returns true only for an entry in the site's user-group service response whose
            // member name or email matches accountName, ignoring case, and whose principal type
            // equals the configured group principal type. Every failure path, including a null
            // destination site or a service error, yields false rather than an exception.
            UserGroup objUserGroup;
            XmlNode xmlNode;
            XmlNode siteGroups;
            bool bFound;
            try
            {
                objUserGroup = null;
                xmlNode = null;
                siteGroups = null;

                if (objSPDestinationSite != null)
                {
                    objUserGroup = new UserGroup();
                    // The service endpoint is the target site URL with the user-group service path
                    // appended, and the call runs under the target site's network credentials.
                    objUserGroup.Url = objSPDestinationSite.objSPTargetSiteReference.spSharePointSiteURL + ResourceStrings.UserGroupService();
                    objUserGroup.Credentials = objSPDestinationSite.objSPTargetSiteReference.spNetworkCredentials;

                    xmlNode = objUserGroup.GetUserCollectionFromSite();
                    // A null response, or one with no child nodes, is treated as not found.
                    if ((xmlNode == null) == false && xmlNode.HasChildNodes)
                    {
                        // Only the child element named by UsersNode is scanned; if it is absent
                        // the result is false.
                        siteGroups = xmlNode[ResourceStrings.UsersNode()];
                        if ((siteGroups == null) == false)
                        {
                            foreach (XmlNode xd in siteGroups)
                            {
                                try
                                {
                                    // A match on either the member name or the email attribute is
                                    // enough; e.g. an accountName of "finance team" matches a
                                    // member named "Finance Team".
                                    if(string.Equals(xd.Attributes[ResourceStrings.MemberNameAttribute()].Value,accountName,StringComparison.InvariantCultureIgnoreCase) ||
                                        string.Equals(xd.Attributes[ResourceStrings.EmailAttribute()].Value,accountName,StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // A name match whose principal type differs is skipped,
                                        // and the scan goes on with the next node.
                                        if (string.Equals(xd.Attributes[ResourceStrings.PrincipalTypeAttribute()].Value,ResourceStrings.UserGroupPrincipalType(),StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            bFound = true;
                                            return bFound;
                                        }
                                    }
                                }
                                catch (Exception inner)
                                {

                                    // A node missing one of the attributes read above throws here.
                                    // The error is logged as a warning and the scan moves on
                                    // instead of ending the lookup.
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.SiteImporter(), ResourceStrings.WarningLogs(), inner.Message);
                                }

                            }

                            bFound = false;
                        }
                        else
                        {
                            bFound = false;
                        }
                    }
                    else
                    {
                        bFound = false;
                    }
                }

                else
                {
                    bFound = false;
                }
            }
            catch (Exception)
            {

                // Any exception from building the client or calling the service counts as not
                // found.
                bFound = false;
            }

            return bFound;
        }

        /// <summary>
        /// For each source-to-destination mapping, collects the role names allowed for the source's
        /// object type. When isValid is false it grants those roles to the destination on
        /// targetFolderUrl. When isValid is true it only records destinations that are not found on
        /// the site, appending them to comments. userPermission maps a source account to its object
        /// type, and mappings whose source is not a key are skipped.
        /// </summary>
        private void PermissionsMappingForTargetFolderGeneric(SharePointItem e, string targetFolderUrl, List<MappingUsers> mappingUsers, Dictionary<string, string> userPermission)
        {

            try
            {
                // An exception in any mapping ends the loop for all remaining mappings and is
                // logged once by the outer catch.
                foreach (MappingUsers mu in mappingUsers)
                {
                    List<string> systemRoleDefinition = new List<string>();
                    string source = mu.Source;
                    string destination = mu.Destination;
                    PermissionsMappingSettings pbg = null;
                    systemRoleDefinition.Clear();
                    // The lookup uses the lower-cased source, so a key stored with capitals is not
                    // found by a dictionary that uses the default comparer.
                    if (userPermission.ContainsKey(source.ToLower()))
                    {
                        string objectType = string.Empty;
                        userPermission.TryGetValue(source.ToLower(), out objectType);
                        // Mapping settings are deserialized again from the NTFS options for every
                        // matched mapping user.
                        pbg = PermissionsMappingSettings.Deserialize(AppConfig2.NtfsOptions.MappingSettings, false, false);
                        foreach (MappingPermissions item in pbg.PermissionsMapping.PermissionsList)
                        {
                            // Which mapping rows apply depends on the object type and on
                            // IsIncludeSite. A User source takes rows for All or User, plus Users
                            // and SiteUser rows when site inclusion is on. E.g. rows (All,
                            // "Read,Edit") and (Users, "Contribute") give Read and Edit without
                            // site inclusion, and all three with it.
                            if (string.Equals(objectType, ResourceStrings.User(), StringComparison.InvariantCultureIgnoreCase))
                            {


                                if (!pbg.IsIncludeSite())
                                {
                                    if (string.Equals(item.Source, ResourceStrings.All(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.Source, ResourceStrings.User(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // A row's destination holds comma-separated role names,
                                        // and all of them are added.
                                        systemRoleDefinition.AddRange(item.Destination.Split(','));
                                    }
                                }
                                else
                                {
                                    if (string.Equals(item.Source, ResourceStrings.All(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.Source, ResourceStrings.User(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.Source, ResourceStrings.Users(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.Source, ResourceStrings.SiteUser(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        systemRoleDefinition.AddRange(item.Destination.Split(','));
                                    }

                                }

                            }
                            else if (string.Equals(objectType, ResourceStrings.Users(), StringComparison.InvariantCultureIgnoreCase))
                            {

                                // A Users source takes only Users rows, and SiteUser rows as well
                                // when site inclusion is on.
                                if (!pbg.IsIncludeSite())
                                {
                                    if (string.Equals(item.Source, ResourceStrings.Users(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        systemRoleDefinition.AddRange(item.Destination.Split(','));
                                    }
                                }
                                else
                                {
                                    if (string.Equals(item.Source, ResourceStrings.Users(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.Source, ResourceStrings.SiteUser(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        systemRoleDefinition.AddRange(item.Destination.Split(','));
                                    }
                                }


                            }
                            else if (string.Equals(objectType, ResourceStrings.SiteUser(), StringComparison.InvariantCultureIgnoreCase))
                            {

                                // A SiteUser source takes only SiteUser rows, regardless of site
                                // inclusion. Any other object type collects nothing and ends in
                                // the no-mapping warning below.
                                if (string.Equals(item.Source, ResourceStrings.SiteUser(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    systemRoleDefinition.AddRange(item.Destination.Split(','));
                                }


                            }
                        }
                        // Duplicates from several matching rows are removed before granting; e.g.
                        // Read from both an All row and a User row is passed once.
                        if (isValid == false)
                        {
                            if (systemRoleDefinition.Count > 0)
                            {
                                this.AssignUserPermissionForDataImporter(null, e, destination, systemRoleDefinition.Distinct().ToList(), targetFolderUrl, true);
                            }
                            else
                            {
                                // With no matching rows, a warning naming the source is logged and
                                // no grant call is made.
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.SiteImporter(), ResourceStrings.RoleMappingWarning(), ResourceStrings.NoRoleMappingPrefix() + source + ResourceStrings.NoRoleMappingSuffix());
                            }
                        }
                        else
                        {
                            //if there is no such user at the destination, then add the unavailable mapped user to the comments
                            if (!IsUserInSiteGroup(destination) && !IsUserOnSite(destination))
                            {
                                // The note goes into the shared comments field, which
                                // WriteMainLogEntry writes out for the current entry and then
                                // clears.
                                comments = comments + ResourceStrings.AppendToComments() + destination + ResourceStrings.AppendBraces();
                            }
                        }
                    }
                }
            }

            catch (Exception ex)
            {
                // Logs the failure as a permission-mapping error and returns without rethrowing.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.SiteImporter(), ResourceStrings.OperationFailure(), ResourceStrings.PermissionMappingErrorOccurred(), ex.Message);
            }


        }


        #region Task Members

        public ImportTimer TaskRunnerEventSource
        {
            // Returns the timer field that serves as the task runner's event source.
            get { return m_TaskRunnerEventSource; }
        }

        public DataSet ResultDataSet
        {
            // Returns the activity log DataSet. CloseTaskActivityPersistance disposes and clears
            // that field, so this returns null afterwards.
            get { return m_ActivityLogDataObject; }
        }

        /// <summary>
        /// Creates the task activity persistance.
        /// </summary>
        /// <param name="activityLogPath">The activity log path.</param>
        /// <returns>true if the log files were created, false otherwise</returns>
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            // Sets the path fields and opens five Unicode writers in the logging folder, each
            // overwriting any earlier file, so the Write*LogEntry methods below have targets.
            // Returns false and logs the message if any step throws.
            bool state = false;
            try
            {
                strActivityLogPathContext = activityLogPath;
                // The base folder path is only stored. Only the logging folder is created here.
                strBaseLoggingFolderPath = activityLogPath + ResourceStrings.BaseFolderSuffix();

                strLoggingFolderPath = activityLogPath + ResourceStrings.LoggingFolderSuffix();

                if (!Directory.Exists(strLoggingFolderPath))
                {
                    Directory.CreateDirectory(strLoggingFolderPath);
                }


                // The machine name, or a fallback when it is empty, is joined between each quoted
                // column name when the header rows are built.
                string sMachineName = Operations.GetMachineName();
                if (sMachineName == string.Empty)
                {
                    sMachineName = ResourceStrings.ServerMachine();
                }
                // The success-log columns are also used by the failure log and the detail log.
                sSuccessFilePath = new StreamWriter(strLoggingFolderPath + ResourceStrings.SuccessFailureLogFile(), false, Encoding.Unicode);
                sSuccessFilePath.WriteLine(CsvFormatter.Quote(ResourceStrings.ColumnTimestamp()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnFolderType()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnObjectUrl()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnOperation()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnStatusCode()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnLogMessage()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnErrorMessage()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnComments()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnNodeId()));
                sSuccessFilePath.Flush();



                // The failure log receives the rows written by WriteAuditLogEntry.
                sFailedFilePath = new StreamWriter(strLoggingFolderPath + ResourceStrings.FailureLogFile(), false, Encoding.Unicode);
                sFailedFilePath.WriteLine(CsvFormatter.Quote(ResourceStrings.ColumnTimestamp()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnFolderType()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnObjectUrl()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnOperation()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnStatusCode()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnLogMessage()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnErrorMessage()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnComments()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnNodeId()));
                sFailedFilePath.Flush();

                // This writer receives rows from WriteWarningLogEntry. Its header has no
                // log-message column.
                sSuccessVerifyFilePath = new StreamWriter(strLoggingFolderPath + ResourceStrings.SuccessVerifyLogFile(), false, Encoding.Unicode);
                sSuccessVerifyFilePath.WriteLine(CsvFormatter.Quote(ResourceStrings.ColumnTimestamp()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnFolderType()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnObjectUrl()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnOperation()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnStatusCode()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnErrorMessage()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnComments()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnNodeId()));
                sSuccessVerifyFilePath.Flush();

                // The header's error number, line number and position columns match the arguments
                // WriteErrorLogEntry writes to this file.
                sFailedVerifyFilePath = new StreamWriter(strLoggingFolderPath + ResourceStrings.FailedVerifyLogFile(), false, Encoding.Unicode);
                sFailedVerifyFilePath.WriteLine(CsvFormatter.Quote(ResourceStrings.ColumnTimestamp()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnFolderType()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnObjectUrl()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnOperation()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnErrorNumber()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnLineNumber()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnPosition()));
                sFailedVerifyFilePath.Flush();

                // The summary file gets no header row, and summaryProcessed is set once it is
                // open.
                sdsw = new StreamWriter(strLoggingFolderPath + ResourceStrings.SummaryFile(), false, Encoding.Unicode);
                summaryProcessed = true;
                sdsw.Flush();
                state = true;
            }
            catch (Exception ex)
            {
                state = false;
                LogManager.GetLogWriter().WriteToLog(string.Empty, string.Empty, ex.Message);
            }
            return state;
        }


        /// <summary>
        /// Starts the summary log in the given folder.
        /// </summary>
        /// <param name="activityLogPath">The activity log path.</param>
        /// <returns>true if the log file was created, false otherwise</returns>
        public bool StartSummaryLog(string activityLogPath)
        {
            // Opens the summary writer in its own folder, creating the folder if needed, and keeps
            // the full file path in logfilePath. This writer is separate from those opened by
            // CreateTaskActivityPersistance and is released by CloseSummaryLog.
            bool state = false;
            try
            {

                strSummaryLogFolderPath = activityLogPath;
                if (!Directory.Exists(strSummaryLogFolderPath))
                {
                    Directory.CreateDirectory(strSummaryLogFolderPath);
                }

                string sMachineName = Operations.GetMachineName();
                if (sMachineName == string.Empty)
                {
                    sMachineName = ResourceStrings.ServerMachine();
                }
                logfilePath = strSummaryLogFolderPath + ResourceStrings.SummaryLogFile();
                sSummaryFilePath = new StreamWriter(strSummaryLogFolderPath + ResourceStrings.SummaryLogFile(), false, Encoding.Unicode);
                // The columns are timestamp, URL, operation, error message, comments and node id.
                // WriteSummaryLogEntry fills rows in the same file.
                sSummaryFilePath.WriteLine(CsvFormatter.Quote(ResourceStrings.ColumnTimestamp()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnObjectUrl()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnOperation()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnErrorMessage()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnComments()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnNodeId()));
                sSummaryFilePath.Flush();

                state = true;
            }
            catch (Exception ex)
            {
                state = false;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.SiteImporter(), ResourceStrings.SummaryLogFailure(), ex.Message);
            }
            return state;
        }

        public bool StartAuditLog(string activityLogPath)
        {

            // Opens the activity log writer in its own folder and writes its header. Returns false
            // and logs if any step throws. CloseAuditLog releases it.
            bool setPath = false;
            try
            {
                strActivityLogFolderPathContext = activityLogPath;

                if (!Directory.Exists(strActivityLogFolderPathContext))
                {
                    Directory.CreateDirectory(strActivityLogFolderPathContext);
                }

                string sMachineName = Operations.GetMachineName();
                if (sMachineName == string.Empty)
                {
                    sMachineName = ResourceStrings.ServerMachine();
                }
                sAuditFilePath = new StreamWriter(strActivityLogFolderPathContext + ResourceStrings.ActivityLogFile(), false, Encoding.Unicode);
                sAuditFilePath.WriteLine(CsvFormatter.Quote(ResourceStrings.ColumnTimestamp()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnFolderType()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnObjectUrl()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnOperation()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnStatusCode()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnDetails()));
                sAuditFilePath.Flush();

                setPath = true;
            }
            catch (Exception ex)
            {
                setPath = false;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.SiteImporter(), ResourceStrings.ActivityLogFailure(), ex.Message);
            }
            return setPath;
        }

        public bool StartDetailLog(string activityLogPath)
        {
            // Opens the detail writer in its own folder with the same columns as the success log.
            // CloseDetailLog releases it.
            bool state = false;
            try
            {
                strDetailLogFolderPath = activityLogPath;

                if (!Directory.Exists(strDetailLogFolderPath))
                {
                    Directory.CreateDirectory(strDetailLogFolderPath);
                }

                string sMachineName = Operations.GetMachineName();
                if (sMachineName == string.Empty)
                {
                    sMachineName = ResourceStrings.ServerMachine();
                }
                sDetailFilePath = new StreamWriter(strDetailLogFolderPath + ResourceStrings.DetailLogFile(), false, Encoding.Unicode);
                sDetailFilePath.WriteLine(CsvFormatter.Quote(ResourceStrings.ColumnTimestamp()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnFolderType()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnObjectUrl()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnOperation()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnStatusCode()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnLogMessage()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnErrorMessage()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnComments()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnNodeId()));
                sDetailFilePath.Flush();

                state = true;
            }
            catch (Exception ex)
            {
                state = false;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.SiteImporter(), ResourceStrings.DetailLogFailure(), ex.Message);
            }
            return state;
        }

        public bool StartWarningLog(string activityLogPath)
        {
            // Opens the warning writer. Its header places node id before the warning column.
            // CloseWarningLog releases it.
            bool state = false;
            try
            {
                strWarningLogFolderPath = activityLogPath;

                if (!Directory.Exists(strWarningLogFolderPath))
                {
                    Directory.CreateDirectory(strWarningLogFolderPath);
                }

                string sMachineName = Operations.GetMachineName();
                if (sMachineName == string.Empty)
                {
                    sMachineName = ResourceStrings.ServerMachine();
                }
                sWarningFilePath = new StreamWriter(strWarningLogFolderPath + ResourceStrings.WarningLogFile(), false, Encoding.Unicode);
                sWarningFilePath.WriteLine(CsvFormatter.Quote(ResourceStrings.ColumnTimestamp()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnFolderType()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnObjectUrl()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnOperation()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnNodeId()) + sMachineName + CsvFormatter.Quote(ResourceStrings.ColumnWarning()));
                sWarningFilePath.Flush();

                state = true;
            }
            catch (Exception ex)
            {
                state = false;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.SiteImporter(), ResourceStrings.WarningLogFailure(), ex.Message);
            }
            return state;
        }

        /// <summary>
        /// Closes the task log writers and releases the activity data.
        /// </summary>
        /// <returns>true</returns>
        public bool CloseTaskActivityPersistance()
        {
            // Only the success writer is null-checked here, so an earlier CloseMainLog call does
            // not stop this method.
            if (sSuccessFilePath != null)
            {
                sSuccessFilePath.Flush();
                sSuccessFilePath.Close();
                sSuccessFilePath.Dispose();
                sSuccessFilePath = null;
            }

            sFailedFilePath.Flush();
            sFailedFilePath.Close();
            sFailedFilePath.Dispose();
            sFailedFilePath = null;

            sSuccessVerifyFilePath.Flush();
            sSuccessVerifyFilePath.Close();
            sSuccessVerifyFilePath.Dispose();
            sSuccessVerifyFilePath = null;

            sFailedVerifyFilePath.Flush();
            sFailedVerifyFilePath.Close();
            sFailedVerifyFilePath.Dispose();
            sFailedVerifyFilePath = null;

            sdsw.Flush();
            sdsw.Close();
            sdsw.Dispose();
            sdsw = null;

            // After this, ResultDataSet returns null and the state data object is gone. The
            // SharePoint reference is dropped too.
            objSPReference = null;
            m_StateDataObject.Dispose();
            m_StateDataObject = null;
            m_ActivityLogDataObject.Dispose();
            m_ActivityLogDataObject = null;

            return true;
        }

        #endregion



        #region Log Members

        public bool CloseMainLog()
        {
            // Each Close* method flushes, closes and then nulls its field. Calling one twice, or
            // before its matching Start method, does nothing.
            if (sSuccessFilePath != null)
            {
                sSuccessFilePath.Flush();
                sSuccessFilePath.Close();
                sSuccessFilePath.Dispose();
                sSuccessFilePath = null;
            }

            return true;
        }

        public bool CloseSummaryLog()
        {
            if (sSummaryFilePath != null)
            {
                sSummaryFilePath.Flush();
                sSummaryFilePath.Close();
                sSummaryFilePath.Dispose();
                sSummaryFilePath = null;
            }

            return true;
        }

        public bool CloseAuditLog()
        {
            if (sAuditFilePath != null)
            {
                sAuditFilePath.Flush();
                sAuditFilePath.Close();
                sAuditFilePath.Dispose();
                sAuditFilePath = null;
            }

            return true;
        }

        public bool CloseDetailLog()
        {
            if (sDetailFilePath != null)
            {
                sDetailFilePath.Flush();
                sDetailFilePath.Close();
                sDetailFilePath.Dispose();
                sDetailFilePath = null;
            }

            return true;
        }

        public bool CloseWarningLog()
        {
            if (sWarningFilePath != null)
            {
                sWarningFilePath.Flush();
                sWarningFilePath.Close();
                sWarningFilePath.Dispose();
                sWarningFilePath = null;
            }

            return true;
        }

        #region error counter
        public bool CanContinueRetrying
        {
            get
            {
                // Returns false only when the current result code repeats the previous entry's
                // code and the warning counter has reached 1000. Any change of code allows
                // retrying to continue.
                if (intSummaryResult == intResultCode)
                {
                    if (warningCounter >= 1000)
                    {
                        return false;

                    }
                    else
                    {
                        return true;

                    }
                }
                else
                {
                    return true;

                }

            }
        }

        public void UpdateRetryCount()
        {
            // Counts consecutive repeats of four specific negative codes. E.g. three entries in a
            // row with -702 give 0, 1, 2. A different code, or any code outside the four, resets
            // the counter to 0. This relies on intSummaryResult still holding the previous entry's
            // code, which WriteMainLogEntry updates only after calling this method.
            switch (intResultCode)
            {
                case -704:
                case -703:
                case -702:
                case -700:
                    {
                        if (intSummaryResult == intResultCode)
                        {
                            warningCounter++;
                        }
                        else
                        {
                            warningCounter = 0;
                        }
                        break;
                    }
                default:
                    {
                        warningCounter = 0;
                        break;
                    }
            }
        }
        #endregion

        public bool IsTaskSoftCancelSignaled
        {
            // Returns the flag raised when a soft cancel is signaled.
            get { return isCancellationSignalRaised; }
        }

        public double TotalProgressUnits
        {
            get
            {
                // The total is the denominator for the percentage computed in
                // CompletedProgressUnits.
                return totalEntries;
            }
            set
            {
                totalEntries = value;
            }
        }

        public double CompletedProgressUnits
        {
            get
            {
                return entryProcessed;
            }
            set
            {
                entryProcessed = value;
                try
                {
                    // The ratio is rounded to two places before scaling; e.g. 30 of 120 gives
                    // 0.25, so the percentage is 25. A zero total, a negative count, or a count
                    // above the total gives 100.
                    if (entryProcessed >= 0 && entryProcessed <= totalEntries && totalEntries > 0)
                    {
                        intPercentage = (int)(System.Math.Round((double)(entryProcessed / totalEntries), 2) * 100);
                    }
                    else
                    {
                        intPercentage = 100;
                    }

                }
                catch (Exception)
                {
                    intPercentage = 0;
                }


            }
        }


        #region LogFile Methods
        private void WriteMainLogEntry()
        {
            try
            {
                // When the success writer is open, writes one row per processed entry. Entries
                // with a negative code or non-empty comments are also counted, copied to the
                // failure and verify logs, summarized and tracked for retry. State is saved for
                // every written row.
                string sMachineName = Operations.GetMachineName();
                if (sMachineName == string.Empty)
                {
                    sMachineName = ResourceStrings.ServerMachine();
                }
                if (sSuccessFilePath != null)
                {
                    // Periods are stripped from sFilePath before quoting. The row layout comes
                    // from MainLogFormat.
                    sSuccessFilePath.WriteLine(ResourceStrings.MainLogFormat(), (sMachineName), CsvFormatter.Quote(sLocalFolderPath), CsvFormatter.Quote(entryIndex), CsvFormatter.Quote(sObjectType), CsvFormatter.Quote(currentPath), CsvFormatter.Quote(sFilePath.Replace(ResourceStrings.FullStop(), "")), CsvFormatter.Quote(sObjectGUID), CsvFormatter.Quote(intResultCode), CsvFormatter.Quote(comments), CsvFormatter.Quote(nodeId));
                    sSuccessFilePath.Flush();
                    // Both conditions count as a processed entry with issues. successFailure is
                    // raised only for a negative code.
                    if (intResultCode < 0 || comments != string.Empty)
                    {
                        totalProcessedSuccess++;
                        totalProcessedSuccessFailure++;
                        totalProcessedOverall++;
                        if (intResultCode < 0)
                        {
                            successFailure++;
                        }
                        WriteAuditLogEntry();
                        UpsertSummaryRow();
                        UpdateRetryCount();

                        // A verify row is written only when entryIndex exceeds the last index
                        // written, so each index gets at most one such row.
                        if (entryIndex > lastEntry)
                        {
                            WriteWarningLogEntry(losslessPath, strlosslessPath);
                            lastEntry = entryIndex;
                        }
                    }

                    // This update comes after UpdateRetryCount so that method compares against the
                    // previous entry's code.
                    intSummaryResult = intResultCode;
                    if (intResultCode < 0)
                    {
                        // A negative code anywhere marks the overall result Incomplete. A later
                        // non-negative entry leaves it Incomplete.
                        impResultSummary = ExportResult.Incomplete;
                    }
                    else if (impResultSummary != ExportResult.Incomplete)
                    {
                        // Any written entry with a non-negative code sets CompletedWithWarnings
                        // unless the result is already Incomplete, whether or not the entry had
                        // comments.
                        impResultSummary = ExportResult.CompletedWithWarnings;
                    }
                    // comments holds the success text only while the state row and data set are
                    // saved. It is then cleared so the next entry starts empty, which also drops
                    // any note added by the permission mapping.
                    comments = ResourceStrings.Success();
                    SaveStateRow();
                    SaveDataSet();
                    comments = string.Empty;
                }




            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LoggingFailure(), ResourceStrings.MainLogWriteFailure(), ex.Message);
            }

        }


        private void WriteSummaryLogEntry()
        {
            try
            {
                // Writes one summary row when the summary writer is open. A failure is logged with
                // the same message as a main-log failure.
                string sMachineName = Operations.GetMachineName();
                if (sMachineName == string.Empty)
                {
                    sMachineName = ResourceStrings.ServerMachine();
                }
                if (sSummaryFilePath != null)
                {
                    sSummaryFilePath.WriteLine(ResourceStrings.SummaryLogFormat(), (sMachineName), CsvFormatter.Quote(sLocalFolderPath), CsvFormatter.Quote(sObjectType), CsvFormatter.Quote(currentPath), CsvFormatter.Quote(intResultCode), CsvFormatter.Quote(comments), CsvFormatter.Quote(nodeId));
                    sSummaryFilePath.Flush();


                }


            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LoggingFailure(), ResourceStrings.MainLogWriteFailure(), ex.Message);
            }

        }

        private void WriteAuditLogEntry()
        {
            // Writes the same columns as the main log into sFailedFilePath, the failure log opened
            // by CreateTaskActivityPersistance. WriteMainLogEntry calls it only for entries with a
            // negative code or comments.
            try
            {
                string sMachineName = Operations.GetMachineName();
                if (sMachineName == string.Empty)
                {
                    sMachineName = ResourceStrings.ServerMachine();
                }
                if (sFailedFilePath != null)
                {
                    sFailedFilePath.WriteLine(ResourceStrings.MainLogFormat(), (sMachineName), CsvFormatter.Quote(sLocalFolderPath), CsvFormatter.Quote(entryIndex), CsvFormatter.Quote(sObjectType), CsvFormatter.Quote(currentPath), CsvFormatter.Quote(sFilePath.Replace(ResourceStrings.FullStop(), "")), CsvFormatter.Quote(sObjectGUID), CsvFormatter.Quote(intResultCode), CsvFormatter.Quote(comments), CsvFormatter.Quote(nodeId));
                    sFailedFilePath.Flush();
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LoggingFailure(), ResourceStrings.AuditLogWriteFailure(), ex.Message);
            }

        }

        private void WriteWarningLogEntry(string _strMovedOrCopiedFrom, string _strMovedOrCopiedTo)
        {
            // Writes the moved-from and moved-to paths into sSuccessVerifyFilePath;
            // WriteMainLogEntry passes losslessPath and strlosslessPath. Unlike the main log,
            // sFilePath is written here with its periods kept.
            try
            {
                string sMachineName = Operations.GetMachineName();
                if (sMachineName == string.Empty)
                {
                    sMachineName = ResourceStrings.ServerMachine();
                }

                if (sSuccessVerifyFilePath != null)
                {
                    sSuccessVerifyFilePath.WriteLine(ResourceStrings.WarningLogFormat(), (sMachineName), CsvFormatter.Quote(sLocalFolderPath), CsvFormatter.Quote(entryIndex), CsvFormatter.Quote(_strMovedOrCopiedFrom), CsvFormatter.Quote(_strMovedOrCopiedTo), CsvFormatter.Quote(sFilePath), CsvFormatter.Quote(intResultCode), CsvFormatter.Quote(comments), CsvFormatter.Quote(nodeId));
                    sSuccessVerifyFilePath.Flush();
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LoggingFailure(), ResourceStrings.WarningLogWriteFailure(), ex.Message);
            }
        }

        private void WriteErrorLogEntry(string objectUrl, string operation, int errorNumber, int lineNumber, int position)
        {
            // Writes the object URL, operation, error number, line number and position to
            // sFailedVerifyFilePath, matching that file's header. Nothing is written unless
            // CreateTaskActivityPersistance has opened that writer.
            try
            {
                string sMachineName = Operations.GetMachineName();
                if (sMachineName == string.Empty)
                {
                    sMachineName = ResourceStrings.ServerMachine();
                }
                if (sFailedVerifyFilePath != null)
                {
                    sFailedVerifyFilePath.WriteLine(ResourceStrings.ErrorLogFormat(), (sMachineName), CsvFormatter.Quote(sLocalFolderPath), CsvFormatter.Quote(entryIndex), CsvFormatter.Quote(objectUrl), CsvFormatter.Quote(operation), CsvFormatter.Quote(errorNumber), CsvFormatter.Quote(lineNumber), CsvFormatter.Quote(position));
                    sFailedVerifyFilePath.Flush();

                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LoggingFailure(), ResourceStrings.ErrorLogWriteFailure(), ex.Message);
            }




        }
        #endregion
        #endregion
    }
}
