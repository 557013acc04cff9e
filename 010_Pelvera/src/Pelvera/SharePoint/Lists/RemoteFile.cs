// A file of an import task's target library as the runner handles it (missing from the first commit): the file model
// of the runner's versions (TaskRunner.FileImportProcess VPFile, TaskRunner.FileOperations File; the project file and TaskRunner.FileOperations point those
// names here), written from those callers: where it is, uploading its content, check-out and check-in, renaming and
// deleting, and the field values staged to go with an upload, over SharePoint's client library (in this build the stand-in in stubs/Microsoft.SharePoint.Client).
using System;
using System.Linq;
using System.IO;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    /// <summary>A file of a target library; it need not exist yet.</summary>
    public partial class RemoteFile : RemoteItem, IDisposable
    {
        private string _serverRelativeUrl;
        private SP.File _file;
        private readonly System.Collections.Generic.Dictionary<string, string> _stagedValues = new System.Collections.Generic.Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private readonly System.Collections.Generic.Dictionary<string, DateTimeKind> _stagedKinds = new System.Collections.Generic.Dictionary<string, DateTimeKind>(StringComparer.OrdinalIgnoreCase);

        public RemoteFile(List list, string serverRelativeUrl)
            : base(list)
        {
            _serverRelativeUrl = "/" + serverRelativeUrl.Trim('/');
        }

        public List GetList()
        {
            return List;
        }

        /// <summary>The file's web (TaskRunner.FileImportProcess asks it for the server version and the connection).</summary>
        public TargetWeb Ctx => List.Web;

        private SP.ClientContext ClientContext => List.ClientContext;

        public string ServerRelativeUrl => _serverRelativeUrl;

        /// <summary>The file's URL relative to its web, without a leading slash ("Docs/F1/a.docx").</summary>
        public string SPFileRelativeFullName => _serverRelativeUrl.Substring(List.WebServerRelativeUrl.Length).Trim('/');

        /// <summary>The file's full URL (the address the server service takes for an item).</summary>
        public string Path => List.Web.TargetWebURL + "/" + SPFileRelativeFullName;

        private SP.File File
        {
            get
            {
                if (_file == null)
                {
                    _file = ClientContext.Web.GetFileByServerRelativeUrl(_serverRelativeUrl);
                    ClientContext.Load(_file);
                    ClientContext.ExecuteQuery();
                }
                return _file;
            }
        }

        // The file under the call forms TaskRunner.FileAndUpdateProcess (ClientFile) and Main (FileRemoteDAO) use.
        public string GetPath() { return Path; }
        public override string GetUrl() { return Path; }
        public Pelvera.SharePoint.Remoting.RequestManagement.SPRequestManager GetRequestManager() { return List.Web.RequestManager; }
        public bool IsCheckedOut => IsSPCheckedOut();

        public RemoteFolder GetParentFolder()
        {
            return ParentFolder;
        }

        /// <summary>When the file was last changed in the library.</summary>
        public DateTime GetLastUpdateTime()
        {
            return File.TimeLastModified;
        }

        /// <summary>The file's version label ("1.0" …).</summary>
        public string GetVersion()
        {
            return File.UIVersionLabel;
        }

        /// <summary>The file's size in bytes.</summary>
        public long GetSize()
        {
            return File.Length;
        }

        public void Dispose()
        {
            ResetStatus();
        }

        /// <summary>Forgets what was read of the file (its check-out state) so that the next question asks the server.</summary>
        public override void ResetStatus()
        {
            _file = null;
        }

        public override bool Exists
        {
            get
            {
                try
                {
                    return File.Exists;
                }
                catch (SP.ServerException)
                {
                    // A file that is not there is reported as not found.
                    ResetStatus();
                    return false;
                }
            }
        }

        /// <summary>The folder that holds the file.</summary>
        public override RemoteFolder ParentFolder => new RemoteFolder(List, _serverRelativeUrl.Substring(0, _serverRelativeUrl.LastIndexOf('/')));

        /// <summary>The file's version label under the name TaskRunner.Main reads it by; none (null) for a file that is not
        /// in the library yet.</summary>
        public string VersionLabel => Exists ? GetVersion() : null;

        /// <summary>The id of the file's content type (empty when the file is missing).</summary>
        public string ContentType
        {
            get
            {
                if (!Exists)
                    return string.Empty;
                SP.ContentType contentType = File.ListItemAllFields.ContentType;
                ClientContext.Load(contentType);
                ClientContext.ExecuteQuery();
                return contentType.StringId ?? string.Empty;
            }
        }

        /// <summary>The login name of the user the file is checked out to (empty when it is not checked out).</summary>
        public string CheckedOutBy
        {
            get
            {
                if (!IsSPCheckedOut())
                    return string.Empty;
                SP.User user = File.CheckedOutByUser;
                ClientContext.Load(user);
                ClientContext.ExecuteQuery();
                return user.LoginName;
            }
        }

        /// <summary>Whether the file is checked out (to anyone).</summary>
        public bool IsSPCheckedOut()
        {
            return Exists && File.CheckOutType != SP.CheckOutType.None;
        }

        /// <summary>Whether the file is checked out to the signed-in user.</summary>
        public bool IsCheckedAndReserved()
        {
            if (!IsSPCheckedOut())
                return false;
            SP.User checkedOutBy = File.CheckedOutByUser;
            SP.User current = ClientContext.Web.CurrentUser;
            ClientContext.Load(checkedOutBy);
            ClientContext.Load(current);
            ClientContext.ExecuteQuery();
            return string.Equals(checkedOutBy.LoginName, current.LoginName, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>Uploads the content, replacing the file; checked in with the comments when the library makes files
        /// checked out.</summary>
        public bool UploadFile(Stream content, string comments, bool keepCheckedOut, bool buffered)
        {
            return Upload(content, true, keepCheckedOut, comments);
        }

        /// <param name="overwrite">Whether an existing file is replaced; when not, an existing file fails the upload.</param>
        public bool UploadFile(Stream content, bool keepCheckedOut, bool isModifiedByUpdate, bool overwrite, string comments)
        {
            return Upload(content, overwrite, keepCheckedOut, comments);
        }

        private bool Upload(Stream content, bool overwrite, bool keepCheckedOut, string comments)
        {
            int cut = _serverRelativeUrl.LastIndexOf('/');
            SP.Folder folder = ClientContext.Web.GetFolderByServerRelativeUrl(_serverRelativeUrl.Substring(0, cut));
            folder.Files.Add(new SP.FileCreationInformation { ContentStream = content, Url = _serverRelativeUrl.Substring(cut + 1), Overwrite = overwrite });
            ClientContext.ExecuteQuery();
            ResetStatus();
            // A staged value is set and otherwise ignored (SetMetaDataIgnore): one for a field the library does not have
            // is left out.
            if (_stagedValues.Count > 0)
                WriteStagedValues(true, true);
            if (!keepCheckedOut && IsSPCheckedOut())
                return CheckIn(comments);
            return true;
        }

        /// <summary>A field value (approval status, approver comment, editor …) staged on the file: the next upload
        /// writes it to the file's list item with the content.</summary>
        public void SetMetaDataIgnore(string fieldName, string value)
        {
            _stagedValues[fieldName] = value;
        }

        /// <summary>A field value (by internal name) staged for the file's list item, as SetMetaDataIgnore.</summary>
        public void SetPropertyValue(string fieldName, string value)
        {
            SetMetaDataIgnore(fieldName, value);
        }

        /// <summary>The kind (local or universal) of a date value staged with SetMetaDataIgnore.</summary>
        public void HandleDateTimeKind(string fieldName, DateTimeKind kind)
        {
            _stagedKinds[fieldName] = kind;
        }

        public override void SetFieldValue(string fieldName, string value)
        {
            SetMetaDataIgnore(fieldName, value);
        }

        /// <summary>The file's URL relative to its web (as SPFileRelativeFullName).</summary>
        public override string RelativeUrl => SPFileRelativeFullName;

        public bool CheckOut()
        {
            File.CheckOut();
            ClientContext.ExecuteQuery();
            ResetStatus();
            return true;
        }

        public bool CheckIn(string comments)
        {
            File.CheckIn(comments ?? string.Empty, SP.CheckinType.MajorCheckIn);
            ClientContext.ExecuteQuery();
            ResetStatus();
            return true;
        }

        /// <summary>Checks the file in without a new version.</summary>
        public bool OverwriteCheckIn(string comments)
        {
            File.CheckIn(comments ?? string.Empty, SP.CheckinType.OverwriteCheckIn);
            ClientContext.ExecuteQuery();
            ResetStatus();
            return true;
        }

        public bool UndoCheckOut()
        {
            File.UndoCheckOut();
            ClientContext.ExecuteQuery();
            ResetStatus();
            return true;
        }

        public bool Delete()
        {
            File.DeleteObject();
            ClientContext.ExecuteQuery();
            ResetStatus();
            return true;
        }

        /// <summary>Gives the file a new name in its folder.</summary>
        public bool Rename(string newName)
        {
            string newUrl = _serverRelativeUrl.Substring(0, _serverRelativeUrl.LastIndexOf('/') + 1) + newName;
            File.MoveTo(newUrl, SP.MoveOperations.None);
            ClientContext.ExecuteQuery();
            _serverRelativeUrl = newUrl;
            ResetStatus();
            return true;
        }

        /// <summary>Writes the field values staged for the file to its list item (as a new version when
        /// <paramref name="createVersion"/>, else over the current one), leaving out, when
        /// <paramref name="onlyListFields"/>, values for fields the library does not have; then forgets them.</summary>
        private void WriteStagedValues(bool onlyListFields, bool createVersion)
        {
            SP.ListItem item = File.ListItemAllFields;
            foreach (System.Collections.Generic.KeyValuePair<string, string> pair in _stagedValues)
            {
                if (onlyListFields && !List.Fields.Any(field => string.Equals(field.InternalName, pair.Key, StringComparison.OrdinalIgnoreCase)))
                    continue;
                DateTimeKind kind;
                DateTime date;
                if (_stagedKinds.TryGetValue(pair.Key, out kind) && DateTime.TryParse(pair.Value, out date))
                    item[pair.Key] = DateTime.SpecifyKind(date, kind);
                else
                    item[pair.Key] = pair.Value;
            }
            if (createVersion)
                item.Update();
            else
                item.UpdateOverwriteVersion();
            ClientContext.ExecuteQuery();
            _stagedValues.Clear();
            _stagedKinds.Clear();
            ResetStatus();
        }
    }
}
