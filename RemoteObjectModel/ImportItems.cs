// The items of a target list as the other version's importer (part 010: App.Importing's DocumentExporter halves,
// CallContext, ResponseState, FolderQuery, SyncRequest) names them, missing from the first commit: a list item
// (CallbackContracts.DocumentItem) is a folder (ContentItem) or a file (ContentFile) of a remote list
// (SiteList), over 032's SharePoint object model like the rest of this model.
using Pelvera.SharePoint.Remoting;
using RemoteSiteModel;

namespace CallbackContracts
{
    /// <summary>A folder or file of a remote list.</summary>
    public abstract class DocumentItem
    {
        private readonly SiteList _list;

        protected DocumentItem(SiteList list)
        {
            _list = list;
        }

        /// <summary>The list that holds the item.</summary>
        public SiteList GetIdentity()
        {
            return _list;
        }
    }

    /// <summary>What a remote call of the importer carries (CallContext.Request, SyncRequest.Envelope); its callers
    /// read no member of it.</summary>
    public class ImportContext
    {
    }
}

namespace RemoteSiteModel
{
    /// <summary>A folder of a remote list.</summary>
    public class ContentItem : CallbackContracts.DocumentItem
    {
        private readonly SPFolder _folder;

        public ContentItem(SiteList list, SPFolder folder) : base(list)
        {
            _folder = folder;
        }

        /// <summary>The 032 folder behind this one.</summary>
        public SPFolder Folder
        {
            get { return _folder; }
        }
    }

    /// <summary>A file of a remote list.</summary>
    public class ContentFile : CallbackContracts.DocumentItem
    {
        private readonly SPFile _file;

        public ContentFile(SiteList list, SPFile file) : base(list)
        {
            _file = file;
        }

        /// <summary>The 032 file behind this one.</summary>
        public SPFile File
        {
            get { return _file; }
        }
    }
}
