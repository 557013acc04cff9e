// The target library's files and folders under the call forms the runner's versions use (missing from the first
// commit): TaskRunner.ImportProcess GetOrCreateItem and TaskRunner.FileAndUpdateProcess GetNewEntry (the file an item is uploaded to, by its URL
// relative to the web), TaskRunner.RequestHandlers GetFile/GetFolder (an item its list-item request found, by its server-relative
// FileRef), TaskRunner.FolderProcess DefaultFields (the library's id, which the server service's document-set capture takes) and
// TaskRunner.FileAndUpdateProcess Dispose (the file step lets go of its library when it ends).
using System;

namespace Pelvera.SharePoint.Lists
{
    public partial class List : IDisposable
    {
        /// <summary>The file <paramref name="fileName"/> at <paramref name="relativeUrl"/> (relative to the web); it need not
        /// exist yet. With <paramref name="checkExistence"/> its existence is asked afresh.</summary>
        public RemoteFile GetOrCreateItem(string fileName, string relativeUrl, bool checkExistence)
        {
            RemoteFile file = GetFile(relativeUrl);
            if (checkExistence)
                file.ResetStatus();
            return file;
        }

        public RemoteFile GetNewEntry(string fileName, string relativeUrl, bool checkExistence)
        {
            return GetOrCreateItem(fileName, relativeUrl, checkExistence);
        }

        /// <summary>A file of the library by its server-relative URL (a list item's FileRef) and item id.</summary>
        public RemoteFile GetFile(string fileRef, int itemId, bool checkExistence)
        {
            RemoteFile file = new RemoteFile(this, fileRef);
            if (checkExistence)
                file.ResetStatus();
            return file;
        }

        /// <summary>A folder of the library by its server-relative URL (a list item's FileRef) and item id.</summary>
        public RemoteFolder GetFolder(string fileRef, int itemId, bool checkExistence)
        {
            RemoteFolder folder = new RemoteFolder(this, fileRef);
            if (checkExistence)
                folder.ResetStatus();
            return folder;
        }

        /// <summary>The library's id under the name TaskRunner.FolderProcess hands it to the document-set capture by.</summary>
        public Guid DefaultFields => Id;

        /// <summary>Forgets the fields and content types read of the library, so that they are read afresh.</summary>
        public void Dispose()
        {
            _fields = null;
            _contentTypesLoaded = false;
        }
    }
}
