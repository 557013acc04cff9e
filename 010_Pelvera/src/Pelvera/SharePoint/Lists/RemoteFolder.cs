// A folder of an import task's target library as the runner handles it (missing from the first commit): the one folder
// model of the runner's versions (TaskRunner.TargetConnectAndMigration Folder, TaskRunner.ImportProcess RemoteObjects.RemoteFolder, TaskRunner.FolderProcess
// XPlicaFolder, TaskRunner.RequestHandlers RemoteFolder; the project file points those names here), written from those callers:
// where it is, whether it exists, creating it (with a content type), and the field values (system dates and users)
// written to its list item, over SharePoint's client library (in this build the stand-in in
// stubs/Microsoft.SharePoint.Client).
using System;
using System.Collections.Generic;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    /// <summary>A folder of a target library (the library's root folder included).</summary>
    public partial class RemoteFolder : RemoteItem, IDisposable
    {
        private readonly string _serverRelativeUrl;
        private readonly Dictionary<string, string> _propertyValues = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, DateTimeKind> _propertyKinds = new Dictionary<string, DateTimeKind>(StringComparer.OrdinalIgnoreCase);
        private bool? _exists;
        private string _timeFormat = string.Empty;

        public RemoteFolder(List list, string serverRelativeUrl)
            : base(list)
        {
            _serverRelativeUrl = "/" + serverRelativeUrl.Trim('/');
        }

        public List Library => List;

        public List Container => List;

        public TargetWeb Web => List.Web;

        public string ServerRelativeUrl => _serverRelativeUrl;

        /// <summary>The folder's URL relative to its web, without a leading slash ("Docs/F1").</summary>
        public override string RelativeUrl => _serverRelativeUrl.Substring(List.WebServerRelativeUrl.Length).Trim('/');

        public string Name => _serverRelativeUrl.Substring(_serverRelativeUrl.LastIndexOf('/') + 1);

        // The folder under the names TaskRunner.FolderImportConditions reads it by (SPLibrary).
        public string FolderUrl => GetUrl();
        public string FolderLeafName => Name;
        public TargetWeb MetadataReader => List.Web;

        public string GetName()
        {
            return Name;
        }

        public override string GetUrl()
        {
            return Web.TargetWebURL + "/" + RelativeUrl;
        }

        /// <summary>Deletes the folder with what it holds.</summary>
        public bool Delete()
        {
            GetFolder().DeleteObject();
            List.ClientContext.ExecuteQuery();
            _exists = false;
            return true;
        }

        public string GetPath()
        {
            return GetUrl();
        }

        public override RemoteFolder ParentFolder => GetParentFolder();

        public RemoteFolder GetParentFolder()
        {
            return new RemoteFolder(List, _serverRelativeUrl.Substring(0, _serverRelativeUrl.LastIndexOf('/')));
        }

        private SP.Folder GetFolder()
        {
            return List.ClientContext.Web.GetFolderByServerRelativeUrl(_serverRelativeUrl);
        }

        /// <summary>Whether the folder is in the library (asked once, until ResetStatus or RefreshFolder).</summary>
        public bool IsFolderAvailable()
        {
            if (!_exists.HasValue)
            {
                SP.Folder folder = GetFolder();
                List.ClientContext.Load(folder);
                try
                {
                    List.ClientContext.ExecuteQuery();
                    _exists = folder.Exists;
                }
                catch (SP.ServerException)
                {
                    // A folder that is not there is reported as not found.
                    _exists = false;
                }
            }
            return _exists.Value;
        }

        public bool TargetItemExists => IsFolderAvailable();

        public override bool Exists => IsFolderAvailable();

        /// <summary>Forgets whether the folder exists and the field values set for it.</summary>
        public override void ResetStatus()
        {
            _exists = null;
            _propertyValues.Clear();
            _propertyKinds.Clear();
        }

        /// <summary>The format of the date values set for the folder (date and time format of the task).</summary>
        public void SetTimeFormat(string timeFormat)
        {
            _timeFormat = timeFormat ?? string.Empty;
        }

        /// <summary>Creates the folder in its parent folder, of the given content type when one is given; its field values
        /// set so far are written with it.</summary>
        public bool CreateRemoteFolder(string contentTypeId)
        {
            SP.Folder parent = List.ClientContext.Web.GetFolderByServerRelativeUrl(_serverRelativeUrl.Substring(0, _serverRelativeUrl.LastIndexOf('/')));
            SP.Folder folder = parent.Folders.Add(Name);
            List.ClientContext.ExecuteQuery();
            _exists = true;
            if (!string.IsNullOrEmpty(contentTypeId) && contentTypeId.StartsWith("0x", StringComparison.OrdinalIgnoreCase))
                _propertyValues["ContentTypeId"] = contentTypeId;
            return RefreshFolder();
        }

        /// <summary>A field value (by internal name) to write to the folder's list item.</summary>
        public void SetPropertyValue(string fieldName, string value)
        {
            _propertyValues[fieldName] = value;
        }

        public override void SetFieldValue(string fieldName, string value)
        {
            SetPropertyValue(fieldName, value);
        }

        /// <summary>The kind (local or universal) of a date value set with SetPropertyValue.</summary>
        public void SetPropertyValueKind(string fieldName, DateTimeKind kind)
        {
            _propertyKinds[fieldName] = kind;
        }

        /// <summary>Writes the field values set for the folder to its list item; false when the folder is missing.</summary>
        public bool RefreshFolder()
        {
            _exists = null;
            if (!IsFolderAvailable())
                return false;
            if (_propertyValues.Count > 0)
            {
                SP.ListItem item = GetFolder().ListItemAllFields;
                foreach (KeyValuePair<string, string> pair in _propertyValues)
                    item[pair.Key] = ToFieldValue(pair.Key, pair.Value);
                item.Update();
                List.ClientContext.ExecuteQuery();
                _propertyValues.Clear();
                _propertyKinds.Clear();
            }
            return true;
        }

        private object ToFieldValue(string fieldName, string value)
        {
            DateTimeKind kind;
            DateTime date;
            if (_propertyKinds.TryGetValue(fieldName, out kind)
                && (DateTime.TryParseExact(value, _timeFormat, null, System.Globalization.DateTimeStyles.None, out date) || DateTime.TryParse(value, out date)))
                return DateTime.SpecifyKind(date, kind);
            return value;
        }

        /// <summary>The content type of the folder's list item (null when the folder is missing).</summary>
        public SP.ContentType GetContentType()
        {
            if (!IsFolderAvailable())
                return null;
            SP.ContentType contentType = GetFolder().ListItemAllFields.ContentType;
            List.ClientContext.Load(contentType);
            List.ClientContext.ExecuteQuery();
            return contentType;
        }

        /// <summary>The id of the folder's content type (null when the folder is missing).</summary>
        public SP.ContentTypeId ContentType => GetContentType()?.Id;

        public void Dispose()
        {
            ResetStatus();
        }
    }
}
