// Members of the main version's TaskRunnerCore that its partials and request handlers call and that no file of the first
// commit holds for the one model (missing from the first commit). MigrateAttachmentsAsFile and
// ImportFileAsListItemAttachment are carried over from another version's file (TaskRunner.Core.cs, out of the build) onto
// 032's item, folder and file; the others are written from their callers: TaskRunnerCore.cs's area and permission
// handlers (MigrateSubArea, MigrateUser), .4 (InitializeListItemExport) and .10 (ImportFile from a stream).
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
            /// <summary>Assigns a source item's role assignments (its permission bindings, .6) to the destination item the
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

        /// <summary>Stores a source file as an attachment of a new item in the destination folder (lists that hold no
        /// documents). Carried over from TaskRunner.Core.cs.</summary>
        private void ImportFileAsListItemAttachment(SPFolder destinationFolder, object sourceFile, string fileName, double innerProcessIndex, Stream content, double fileSize)
        {
            try
            {
                _targetItem = null;
                _isPreExportActionDone = false;
                ImportListItem(null, destinationFolder, false, ref _targetItem, fileName);

                // The attachment is added only when a target item was found or created.
                if (_targetItem != null && content != null)
                {
                    // The content is copied to memory and rewound so it is read from the start.
                    MemoryStream memStream = new MemoryStream();
                    content.CopyTo(memStream);
                    memStream.Position = 0;
                    // (The other version checks the item out first; 032's items of a list that holds no documents have
                    // no check-out.)
                    AddAttachment(memStream, _targetItem, fileName);
                }
            }
            catch (Exception ex)
            {
                _actionResult = -801;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore", "ImportFileAsListItemAttachment", ex.Message);
            }
        }

        /// <summary>Stores an attachment of a source item as a file in the destination folder (the attachments-as-files
        /// option). Carried over from TaskRunner.Core.cs.</summary>
        internal void MigrateAttachmentsAsFile(string attachmentPath, SPListItem sourceItem, SPFolder destinationFolder)
        {
            try
            {
                Stream content = sourceItem._GetAttachment(attachmentPath);
                content.Position = 0;
                _fileSize = GetSizeFromBytesToKB(content.Length);
                _actionFileSize = _fileSize.ToString();
                // The size is in KB and adds to the run total, even if the upload later fails.
                _totalSize += _fileSize;
                // The file name is the text after the last separator of the attachment path.
                string fileName = attachmentPath.Substring(attachmentPath.LastIndexOf('/') + 1);
                SPFile file = _destinationList.UploadFile(fileName, destinationFolder.RelativeUrl + "/" + fileName, true);
                ImportFile(file, attachmentPath, 1, content);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore", "MigrateAttachmentsAsFile", ex.Message);
            }
        }
    }
}
#endif
