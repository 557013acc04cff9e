// A target folder as a document set, and the writing of a folder's field values in the metadata-update pass (missing
// from the first commit), written from the runner's callers: TaskRunner.FolderProcess creates a folder as a document set
// (CreateRemoteDocumentSet) or stages the column defaults that apply where a new folder goes (AddDefaultProperties);
// TaskRunner.ImportProcess asks a document-set folder whether and how its version is captured after its files are imported (DocSet);
// TaskRunner.FileAndUpdateProcess writes a folder's staged values (SetProcessMetadata). Over SharePoint's client library (in this build
// the stand-in in stubs/Microsoft.SharePoint.Client).
using System;
using System.Collections.Generic;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    public partial class RemoteFolder
    {
        private DocumentSetDetails _docSet;

        /// <summary>The folder as a document set (whether and how its versions are captured).</summary>
        public DocumentSetDetails DocSet => _docSet ?? (_docSet = new DocumentSetDetails(this));

        /// <summary>Creates the folder in its parent folder as a document set of the library's content type
        /// <paramref name="contentTypeName"/>; its field values set so far are written with it. False when the library has no
        /// such content type or the folder is missing afterwards.</summary>
        public bool CreateRemoteDocumentSet(string contentTypeName)
        {
            SP.ContentType contentType = List.GetContentType(contentTypeName);
            if (contentType == null)
                return false;
            SP.Folder parent = List.ClientContext.Web.GetFolderByServerRelativeUrl(_serverRelativeUrl.Substring(0, _serverRelativeUrl.LastIndexOf('/')));
            SP.DocumentSet.DocumentSet.Create(List.ClientContext, parent, Name, contentType.Id);
            List.ClientContext.ExecuteQuery();
            _docSet = null;
            return RefreshFolder();
        }

        /// <summary>Stages the default column values that apply where the folder is created (the library's column default
        /// value settings of its parent folders, SharePoint 2010 and later) for those columns not set for the folder yet,
        /// to be written with the folder.</summary>
        public void AddDefaultProperties()
        {
            foreach (KeyValuePair<string, string> value in List.GetAllDefaultFoldersMetadataValue(GetParentFolder()))
            {
                if (!_propertyValues.ContainsKey(value.Key))
                    _propertyValues[value.Key] = value.Value;
            }
        }

        /// <summary>Writes the field values set for the folder to its list item; false, with the reason in
        /// <paramref name="message"/>, when that fails.</summary>
        public bool SetProcessMetadata(ref string message)
        {
            try
            {
                if (RefreshFolder())
                    return true;
                message = "The folder is not in the library: " + ServerRelativeUrl;
            }
            catch (SP.ServerException ex)
            {
                message = ex.Message;
            }
            return false;
        }
    }

    /// <summary>What the runner asks of a folder as a document set: whether its version can be captured, whether the
    /// capture is a minor one, and the library id the server service's capture takes.</summary>
    public class DocumentSetDetails
    {
        private const string DocumentSetContentTypeId = "0x0120D520";
        private readonly RemoteFolder _folder;
        private bool? _isDocumentSet;

        public DocumentSetDetails(RemoteFolder folder)
        {
            _folder = folder;
        }

        private bool IsDocumentSet
        {
            get
            {
                if (!_isDocumentSet.HasValue)
                {
                    SP.ContentType contentType = _folder.GetContentType();
                    _isDocumentSet = contentType != null && contentType.StringId != null
                        && contentType.StringId.StartsWith(DocumentSetContentTypeId, StringComparison.OrdinalIgnoreCase);
                }
                return _isDocumentSet.Value;
            }
        }

        /// <summary>Whether the folder is a document set whose versions can be captured: its library keeps versions and
        /// can hold document sets (SharePoint 2010 or later).</summary>
        public bool CanbeCaptured => IsDocumentSet && _folder.List.EnableVersioning && _folder.List.CanCreateDocumentSetLibrary();

        /// <summary>Whether the documents imported into the document set stay minor (draft) versions, its library keeping
        /// minor versions: its version is then captured as a minor one.</summary>
        public bool IsDocumentSetImportDocument => IsDocumentSet && _folder.List.EnableMinorVersions;

        /// <summary>The id of the document set's library (the server service captures a version by library and folder).</summary>
        public Guid CaptureVersion => _folder.List.Id;
    }
}
