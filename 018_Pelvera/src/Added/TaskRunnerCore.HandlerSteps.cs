// Members of the main version's TaskRunnerCore that its partials and request handlers call and that no file of the first
// commit holds for the one model (missing from the first commit), written from their callers (TaskRunner.Core.cs's
// attachments as files hand ImportFile the source's modified time): TaskRunnerCore.cs's area and permission
// handlers (MigrateSubArea, MigrateUser), .ExportListItem (InitializeListItemExport) and .WriteFile (ImportFile from a stream).
#if MAIN_TASKRUNNERCORE
using System;
using System.IO;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        public partial class PermissionsRequestHandler
        {
            /// <summary>Assigns a source item's role assignments (its permission bindings, .ObjectPermissions) to the destination item the
            /// handler holds, one by one, as the item's roles are assigned (OnAssignRole).</summary>
            public void MigratePermissions(object sender, System.Collections.Generic.List<Csom.RoleAssignment> bindings)
            {
                if (bindings == null)
                {
                    return;
                }
                foreach (Csom.RoleAssignment role in bindings)
                {
                    ((IPermissionsRequestHandler)this).OnAssignRole(role, (int)TreeviewXML_BrowserData.ObjectType.Item);
                }
            }
        }

        /// <summary>Migrates an area found under another area into the target area's web, as MigrateArea does for a
        /// top-level area (the run's source web being the web the area must differ from).</summary>
        private void MigrateSubArea(Area area, Area targetArea)
        {
            SPWeb destinationWeb = targetArea != null ? targetArea.GetSubSite() : null;
            if (area == null || destinationWeb == null)
            {
                return;
            }
            MigrateArea(area, _sourceWeb, destinationWeb, false);
        }

        /// <summary>Makes a user the source's permissions name known on the destination web: under the login the user
        /// mapping gives (the mapping is recorded), else under the source login.</summary>
        private void MigrateUser(SPUser user)
        {
            if (user == null || _destinationWeb == null)
            {
                return;
            }
            try
            {
                string destinationLogin = user.LoginName, mappedUser = string.Empty, mappedId = string.Empty, email = string.Empty;
                if (QueryMappedUser(user.LoginName, false, ref mappedUser, ref mappedId, ref email) && !string.IsNullOrEmpty(mappedUser))
                {
                    AddUserMappingRow(user.LoginName, mappedUser);
                    destinationLogin = mappedUser;
                }
                Csom.ClientContext context = _destinationWeb.RequestManager.CreateClientContext(_destinationWeb.Url);
                context.Web.EnsureUser(destinationLogin);
                context.ExecuteQuery();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore", "MigrateUser", user.LoginName, ex.Message);
            }
        }

        /// <summary>Resets the per-item state before a list item is exported (the flags and error texts the file import
        /// also starts from), so nothing of the previous item carries over.</summary>
        private void InitializeListItemExport(SPListItem sourceItem)
        {
            InitializeFileImport();
        }

        /// <summary>Imports the content of a stream into the destination file, as ImportFile does with a server response:
        /// prepared, begun, uploaded, then tracked.</summary>
        /// <summary>TaskRunner.Core.cs's form (an attachment stored as a file): the source's modified time, which the file's
        /// system data takes, in place of its path (the file's own address stands for it in the logs).</summary>
        private void ImportFile(SPFile file, DateTime sourceModified, double innerProcessIndex, Stream content)
        {
            _fileTimeLastModified = sourceModified;
            ImportFile(file, file.Url, innerProcessIndex, content);
        }

        private void ImportFile(SPFile file, string absoluteSourceFilePath, double innerProcessIndex, Stream content)
        {
            if (PrepareFileImport(file, absoluteSourceFilePath, innerProcessIndex) && BeginFileImport(file, innerProcessIndex))
            {
                try
                {
                    ImportFileFromSource(file, content);
                }
                catch (Exception exception)
                {
                    _actionStatusIndex = -4;
                    _actionResult = -7;
                    _actionRemarks = exception.Message;
                    _actionStatus = MessageConstants.Error;
                    _entryFileErrors++;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore : ImportFile", "ImportFileFromSource", exception.Message);
                }
                finally
                {
                    ProcessIndex += innerProcessIndex;
                    TrackImportProcess();
                    UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                }
            }
            else
            {
                _isFileImportFailed = true;
            }
        }
    }
}
#endif
